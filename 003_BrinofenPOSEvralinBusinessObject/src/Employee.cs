/*
 * Holds one employee record of twenty-three values: identity, name, status flags, dates, pay,
 * login and contact data. An Employee is filled from explicit arguments, from an IDictionary or
 * from an XmlNode. The two keyed constructors read each value through DataHelper by its lower-case
 * property name, but they pass different numeric fallbacks: 0 for a dictionary, MinValue for XML.
 * Every setter stores the value, notifies and clears the cached Items dictionary only when the
 * value changes, and Items then rebuilds itself from the fields on the next read. Empty supplies
 * one shared blank instance, and PropertyInformation lists the properties for data readers.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;

using Brinofen.Common.Collections;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Evralin.BusinessObjects {
	[System.Serializable]
	public class Employee : Brinofen.Common.Domain.EntityBase {

		#region Fields

		/// <summary>
		/// Only _id uses int.MinValue as its blank value in Empty and in the dictionary
		/// constructor; the other integer fields use 0 there.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _id;
		/// <summary>
		/// Text fields start as null, and null is also their fallback in both keyed constructors,
		/// so an absent key and an unset object hold the same value.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _ssn = null;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _firstname = null;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _lastname = null;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _statusid;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _badge = null;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _allowrehire;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _isborrowed;
		/// <summary>
		/// Both dates fall back to MxConstants.DATETIME_NULL in both keyed constructors, and Empty
		/// uses the same value.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _hiredate;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _birthdate;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _gender;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _securitylevel;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _paytypeid;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _password = null;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _isrehired;
		/// <summary>
		/// Starts at 0, the blank value that Empty and the dictionary constructor also use; the XML
		/// constructor passes decimal.MinValue instead.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _salary = 0;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _address1 = null;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _address2 = null;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _city = null;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _state = null;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _zip = null;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _homephone = null;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _email = null;
		/// <summary>
		/// Backing field for Empty: created on first read and then returned to every caller.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static Employee _empty = null;

		#endregion

		#region Constructor(s)

		public Employee() {}

		/// <summary>
		/// Assigns fields directly and skips the setters, so no change notifications are raised;
		/// the Items cache, still null, is built from these values on its first read.
		/// </summary>
		public Employee(
			int id,
			string ssn, 
			string firstname, 
			string lastname, 
			int statusid, 
			string badge, 
			int allowrehire, 
			int isborrowed, 
			DateTime hiredate, 
			DateTime birthdate, 
			int gender, 
			int securitylevel, 
			int paytypeid, 
			string password, 
			int isrehired, 
			decimal salary, 
			string address1, 
			string address2, 
			string city, 
			string state, 
			string zip, 
			string homephone, 
			string email) : this () {
			_id = id;
			_ssn = ssn;
			_firstname = firstname;
			_lastname = lastname;
			_statusid = statusid;
			_badge = badge;
			_allowrehire = allowrehire;
			_isborrowed = isborrowed;
			_hiredate = hiredate;
			_birthdate = birthdate;
			_gender = gender;
			_securitylevel = securitylevel;
			_paytypeid = paytypeid;
			_password = password;
			_isrehired = isrehired;
			_salary = salary;
			_address1 = address1;
			_address2 = address2;
			_city = city;
			_state = state;
			_zip = zip;
			_homephone = homephone;
			_email = email;
		}
		/// <summary>
		/// The third argument of each DataHelper call is its fallback: int.MinValue for id, 0 for
		/// every other number including salary, DATETIME_NULL for the dates and null for text. For
		/// example, a dictionary holding only id and firstname yields statusid 0 and hiredate
		/// DATETIME_NULL.
		/// </summary>
		public Employee(IDictionary dictionary) : this() {			
			_id = DataHelper.TryGetValueFromDictionary<int>(dictionary, "id", int.MinValue);
			_ssn = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ssn", null);
			_firstname = DataHelper.TryGetValueFromDictionary<string>(dictionary, "firstname", null);
			_lastname = DataHelper.TryGetValueFromDictionary<string>(dictionary, "lastname", null);
			_statusid = DataHelper.TryGetValueFromDictionary<int>(dictionary, "statusid", (int)0);
			_badge = DataHelper.TryGetValueFromDictionary<string>(dictionary, "badge", null);
			_allowrehire = DataHelper.TryGetValueFromDictionary<int>(dictionary, "allowrehire", (int)0);
			_isborrowed = DataHelper.TryGetValueFromDictionary<int>(dictionary, "isborrowed", (int)0);
			_hiredate = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "hiredate", MxConstants.DATETIME_NULL);
			_birthdate = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "birthdate", MxConstants.DATETIME_NULL);
			_gender = DataHelper.TryGetValueFromDictionary<int>(dictionary, "gender", (int)0);
			_securitylevel = DataHelper.TryGetValueFromDictionary<int>(dictionary, "securitylevel", (int)0);
			_paytypeid = DataHelper.TryGetValueFromDictionary<int>(dictionary, "paytypeid", (int)0);
			_password = DataHelper.TryGetValueFromDictionary<string>(dictionary, "password", null);
			_isrehired = DataHelper.TryGetValueFromDictionary<int>(dictionary, "isrehired", (int)0);
			_salary = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "salary", (decimal)0);
			_address1 = DataHelper.TryGetValueFromDictionary<string>(dictionary, "address1", null);
			_address2 = DataHelper.TryGetValueFromDictionary<string>(dictionary, "address2", null);
			_city = DataHelper.TryGetValueFromDictionary<string>(dictionary, "city", null);
			_state = DataHelper.TryGetValueFromDictionary<string>(dictionary, "state", null);
			_zip = DataHelper.TryGetValueFromDictionary<string>(dictionary, "zip", null);
			_homephone = DataHelper.TryGetValueFromDictionary<string>(dictionary, "homephone", null);
			_email = DataHelper.TryGetValueFromDictionary<string>(dictionary, "email", null);
		}
		/// <summary>
		/// Uses the same keys as the dictionary constructor, but the numeric fallbacks differ:
		/// every integer uses int.MinValue and salary uses decimal.MinValue. An Employee read from
		/// XML without a statusid element therefore carries int.MinValue where one from a
		/// dictionary would carry 0, so code that tests for a blank value has to allow for both.
		/// </summary>
		public Employee(System.Xml.XmlNode node) : this() {			
			_id = DataHelper.TryGetValueFromNode<int>(node, "id", int.MinValue);
			_ssn = DataHelper.TryGetValueFromNode<string>(node, "ssn", null);
			_firstname = DataHelper.TryGetValueFromNode<string>(node, "firstname", null);
			_lastname = DataHelper.TryGetValueFromNode<string>(node, "lastname", null);
			_statusid = DataHelper.TryGetValueFromNode<int>(node, "statusid", int.MinValue);
			_badge = DataHelper.TryGetValueFromNode<string>(node, "badge", null);
			_allowrehire = DataHelper.TryGetValueFromNode<int>(node, "allowrehire", int.MinValue);
			_isborrowed = DataHelper.TryGetValueFromNode<int>(node, "isborrowed", int.MinValue);
			_hiredate = DataHelper.TryGetValueFromNode<DateTime>(node, "hiredate", MxConstants.DATETIME_NULL);
			_birthdate = DataHelper.TryGetValueFromNode<DateTime>(node, "birthdate", MxConstants.DATETIME_NULL);
			_gender = DataHelper.TryGetValueFromNode<int>(node, "gender", int.MinValue);
			_securitylevel = DataHelper.TryGetValueFromNode<int>(node, "securitylevel", int.MinValue);
			_paytypeid = DataHelper.TryGetValueFromNode<int>(node, "paytypeid", int.MinValue);
			_password = DataHelper.TryGetValueFromNode<string>(node, "password", null);
			_isrehired = DataHelper.TryGetValueFromNode<int>(node, "isrehired", int.MinValue);
			_salary = DataHelper.TryGetValueFromNode<decimal>(node, "salary", decimal.MinValue);
			_address1 = DataHelper.TryGetValueFromNode<string>(node, "address1", null);
			_address2 = DataHelper.TryGetValueFromNode<string>(node, "address2", null);
			_city = DataHelper.TryGetValueFromNode<string>(node, "city", null);
			_state = DataHelper.TryGetValueFromNode<string>(node, "state", null);
			_zip = DataHelper.TryGetValueFromNode<string>(node, "zip", null);
			_homephone = DataHelper.TryGetValueFromNode<string>(node, "homephone", null);
			_email = DataHelper.TryGetValueFromNode<string>(node, "email", null);
		}

		#endregion

		#region Properties

		public virtual int id {
			get { return _id; }
			set {
				// This setter and every setter below follow one rule. Only when Equals finds a
				// different value do they store it, raise OnPropertyChanged with the property's
				// name and null _items. Setting the value already held leaves both the listeners
				// and the cache untouched.
				if ((_id == null && value != null) || (value != null && _id.Equals(value) == false) || (value == null && _id != null)) {
					_id = value;
					OnPropertyChanged("id");
					_items = null;
				}
			}
		}
		public virtual string ssn {
			get { return _ssn; }
			set {
				// The value is a string, so Equals compares ordinally and case-sensitively;
				// changing only the letter case of ssn counts as a change and notifies.
				if ((_ssn == null && value != null) || (value != null && _ssn.Equals(value) == false) || (value == null && _ssn != null)) {
					_ssn = value;
					OnPropertyChanged("ssn");
					_items = null;
				}
			}
		}
		public virtual string firstname {
			get { return _firstname; }
			set {
				// The string passed to OnPropertyChanged also appears as the Items key and in the
				// reflection lookup, so renaming the property means updating all three.
				if ((_firstname == null && value != null) || (value != null && _firstname.Equals(value) == false) || (value == null && _firstname != null)) {
					_firstname = value;
					OnPropertyChanged("firstname");
					_items = null;
				}
			}
		}
		public virtual string lastname {
			get { return _lastname; }
			set {
				if ((_lastname == null && value != null) || (value != null && _lastname.Equals(value) == false) || (value == null && _lastname != null)) {
					_lastname = value;
					OnPropertyChanged("lastname");
					_items = null;
				}
			}
		}
		/// <summary>
		/// Example: statusid 0 set to 2 stores 2, raises "statusid" and nulls _items, so the next
		/// Items read gives 2; setting 2 again does nothing.
		/// </summary>
		public virtual int statusid {
			get { return _statusid; }
			set {
				if ((_statusid == null && value != null) || (value != null && _statusid.Equals(value) == false) || (value == null && _statusid != null)) {
					_statusid = value;
					OnPropertyChanged("statusid");
					_items = null;
				}
			}
		}
		public virtual string badge {
			get { return _badge; }
			set {
				if ((_badge == null && value != null) || (value != null && _badge.Equals(value) == false) || (value == null && _badge != null)) {
					_badge = value;
					OnPropertyChanged("badge");
					_items = null;
				}
			}
		}
		/// <summary>
		/// Stored as an int; the class places no range on it, so any integer is accepted.
		/// </summary>
		public virtual int allowrehire {
			get { return _allowrehire; }
			set {
				if ((_allowrehire == null && value != null) || (value != null && _allowrehire.Equals(value) == false) || (value == null && _allowrehire != null)) {
					_allowrehire = value;
					OnPropertyChanged("allowrehire");
					_items = null;
				}
			}
		}
		public virtual int isborrowed {
			get { return _isborrowed; }
			set {
				if ((_isborrowed == null && value != null) || (value != null && _isborrowed.Equals(value) == false) || (value == null && _isborrowed != null)) {
					_isborrowed = value;
					OnPropertyChanged("isborrowed");
					_items = null;
				}
			}
		}
		/// <summary>
		/// DateTime.Equals compares ticks only, so two values with equal ticks but a different Kind
		/// count as equal and raise no notification.
		/// </summary>
		public virtual DateTime hiredate {
			get { return _hiredate; }
			set {
				if ((_hiredate == null && value != null) || (value != null && _hiredate.Equals(value) == false) || (value == null && _hiredate != null)) {
					_hiredate = value;
					OnPropertyChanged("hiredate");
					_items = null;
				}
			}
		}
		public virtual DateTime birthdate {
			get { return _birthdate; }
			set {
				if ((_birthdate == null && value != null) || (value != null && _birthdate.Equals(value) == false) || (value == null && _birthdate != null)) {
					_birthdate = value;
					OnPropertyChanged("birthdate");
					_items = null;
				}
			}
		}
		public virtual int gender {
			get { return _gender; }
			set {
				if ((_gender == null && value != null) || (value != null && _gender.Equals(value) == false) || (value == null && _gender != null)) {
					_gender = value;
					OnPropertyChanged("gender");
					_items = null;
				}
			}
		}
		public virtual int securitylevel {
			get { return _securitylevel; }
			set {
				if ((_securitylevel == null && value != null) || (value != null && _securitylevel.Equals(value) == false) || (value == null && _securitylevel != null)) {
					_securitylevel = value;
					OnPropertyChanged("securitylevel");
					_items = null;
				}
			}
		}
		public virtual int paytypeid {
			get { return _paytypeid; }
			set {
				if ((_paytypeid == null && value != null) || (value != null && _paytypeid.Equals(value) == false) || (value == null && _paytypeid != null)) {
					_paytypeid = value;
					OnPropertyChanged("paytypeid");
					_items = null;
				}
			}
		}
		/// <summary>
		/// Stored and returned exactly as given, and the value is also exposed through Items and
		/// PropertyInformation like every other field.
		/// </summary>
		public virtual string password {
			get { return _password; }
			set {
				if ((_password == null && value != null) || (value != null && _password.Equals(value) == false) || (value == null && _password != null)) {
					_password = value;
					OnPropertyChanged("password");
					_items = null;
				}
			}
		}
		public virtual int isrehired {
			get { return _isrehired; }
			set {
				if ((_isrehired == null && value != null) || (value != null && _isrehired.Equals(value) == false) || (value == null && _isrehired != null)) {
					_isrehired = value;
					OnPropertyChanged("isrehired");
					_items = null;
				}
			}
		}
		/// <summary>
		/// decimal.Equals compares numeric value, not scale, so setting 10.00m over 10.0m counts as
		/// no change and raises nothing.
		/// </summary>
		public virtual decimal salary {
			get { return _salary; }
			set {
				if ((_salary == null && value != null) || (value != null && _salary.Equals(value) == false) || (value == null && _salary != null)) {
					_salary = value;
					OnPropertyChanged("salary");
					_items = null;
				}
			}
		}
		public virtual string address1 {
			get { return _address1; }
			set {
				if ((_address1 == null && value != null) || (value != null && _address1.Equals(value) == false) || (value == null && _address1 != null)) {
					_address1 = value;
					OnPropertyChanged("address1");
					_items = null;
				}
			}
		}
		public virtual string address2 {
			get { return _address2; }
			set {
				// Going from a value to null meets the last clause and going from null to a value
				// meets the first, so both count as changes; null to null raises nothing.
				if ((_address2 == null && value != null) || (value != null && _address2.Equals(value) == false) || (value == null && _address2 != null)) {
					_address2 = value;
					OnPropertyChanged("address2");
					_items = null;
				}
			}
		}
		public virtual string city {
			get { return _city; }
			set {
				if ((_city == null && value != null) || (value != null && _city.Equals(value) == false) || (value == null && _city != null)) {
					_city = value;
					OnPropertyChanged("city");
					_items = null;
				}
			}
		}
		public virtual string state {
			get { return _state; }
			set {
				if ((_state == null && value != null) || (value != null && _state.Equals(value) == false) || (value == null && _state != null)) {
					_state = value;
					OnPropertyChanged("state");
					_items = null;
				}
			}
		}
		public virtual string zip {
			get { return _zip; }
			set {
				if ((_zip == null && value != null) || (value != null && _zip.Equals(value) == false) || (value == null && _zip != null)) {
					_zip = value;
					OnPropertyChanged("zip");
					_items = null;
				}
			}
		}
		public virtual string homephone {
			get { return _homephone; }
			set {
				if ((_homephone == null && value != null) || (value != null && _homephone.Equals(value) == false) || (value == null && _homephone != null)) {
					_homephone = value;
					OnPropertyChanged("homephone");
					_items = null;
				}
			}
		}
		public virtual string email {
			get { return _email; }
			set {
				if ((_email == null && value != null) || (value != null && _email.Equals(value) == false) || (value == null && _email != null)) {
					_email = value;
					OnPropertyChanged("email");
					_items = null;
				}
			}
		}

		#endregion

		#region Items

		/// <summary>
		/// Snapshot of the field values keyed by property name, listed in the same order as
		/// PropertyInformation; it is built on first read and discarded by any setter that changes
		/// a value.
		/// </summary>
		private Dictionary<string, object> _items;
		/// <summary>
		/// Kept out of XML serialization, since the individual properties carry the same values.
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string, object> Items {
			get {
				// Dictionary.Add throws on a repeated key, so each key below must appear only
				// once.
				if(_items == null) {
					_items = new Dictionary<string, object>();
					_items.Add("id", _id);
					_items.Add("ssn", _ssn);
					_items.Add("firstname", _firstname);
					_items.Add("lastname", _lastname);
					_items.Add("statusid", _statusid);
					_items.Add("badge", _badge);
					_items.Add("allowrehire", _allowrehire);
					_items.Add("isborrowed", _isborrowed);
					_items.Add("hiredate", _hiredate);
					_items.Add("birthdate", _birthdate);
					_items.Add("gender", _gender);
					_items.Add("securitylevel", _securitylevel);
					_items.Add("paytypeid", _paytypeid);
					_items.Add("password", _password);
					_items.Add("isrehired", _isrehired);
					_items.Add("salary", _salary);
					_items.Add("address1", _address1);
					_items.Add("address2", _address2);
					_items.Add("city", _city);
					_items.Add("state", _state);
					_items.Add("zip", _zip);
					_items.Add("homephone", _homephone);
					_items.Add("email", _email);
				}
				
				return _items;
			}	
		}

		#endregion

		/// <summary>
		/// Assigned through the setters, so fields moved off their defaults, such as id going from
		/// 0 to int.MinValue, raise notifications on the new instance, while the null and 0
		/// assignments match the defaults and raise nothing. The same instance is then returned
		/// every time, so changing one of its properties changes Empty for all callers.
		/// </summary>
		public static Employee Empty {
			get {
				if(_empty == null) {
					_empty = new Employee();
					_empty.id = int.MinValue;
					_empty.ssn = null;
					_empty.firstname = null;
					_empty.lastname = null;
					_empty.statusid = 0;
					_empty.badge = null;
					_empty.allowrehire = 0;
					_empty.isborrowed = 0;
					_empty.hiredate = MxConstants.DATETIME_NULL;
					_empty.birthdate = MxConstants.DATETIME_NULL;
					_empty.gender = 0;
					_empty.securitylevel = 0;
					_empty.paytypeid = 0;
					_empty.password = null;
					_empty.isrehired = 0;
					_empty.salary = 0;
					_empty.address1 = null;
					_empty.address2 = null;
					_empty.city = null;
					_empty.state = null;
					_empty.zip = null;
					_empty.homephone = null;
					_empty.email = null;
				}
				return _empty;
			}
		}

		#region Reader Information static methods

		/// <summary>
		/// Type.GetProperty returns null for a name that doesn't exist, so these strings must
		/// follow any property rename; their order matches the Items keys.
		/// </summary>
		public static PropertyInfoCollection PropertyInformation() {
			System.Type type = typeof(Employee);
			PropertyInfoCollection propertyCollection = new PropertyInfoCollection();
			propertyCollection.Add(type.GetProperty("id"));
			propertyCollection.Add(type.GetProperty("ssn"));
			propertyCollection.Add(type.GetProperty("firstname"));
			propertyCollection.Add(type.GetProperty("lastname"));
			propertyCollection.Add(type.GetProperty("statusid"));
			propertyCollection.Add(type.GetProperty("badge"));
			propertyCollection.Add(type.GetProperty("allowrehire"));
			propertyCollection.Add(type.GetProperty("isborrowed"));
			propertyCollection.Add(type.GetProperty("hiredate"));
			propertyCollection.Add(type.GetProperty("birthdate"));
			propertyCollection.Add(type.GetProperty("gender"));
			propertyCollection.Add(type.GetProperty("securitylevel"));
			propertyCollection.Add(type.GetProperty("paytypeid"));
			propertyCollection.Add(type.GetProperty("password"));
			propertyCollection.Add(type.GetProperty("isrehired"));
			propertyCollection.Add(type.GetProperty("salary"));
			propertyCollection.Add(type.GetProperty("address1"));
			propertyCollection.Add(type.GetProperty("address2"));
			propertyCollection.Add(type.GetProperty("city"));
			propertyCollection.Add(type.GetProperty("state"));
			propertyCollection.Add(type.GetProperty("zip"));
			propertyCollection.Add(type.GetProperty("homephone"));
			propertyCollection.Add(type.GetProperty("email"));
			return propertyCollection;
		}

		/// <summary>
		/// Delegates to PropertyInformation, so each call returns a freshly built collection.
		/// </summary>
		public static PropertyInfoCollection ReaderPropertyInformation() { return PropertyInformation(); }
		#endregion
	}
}
