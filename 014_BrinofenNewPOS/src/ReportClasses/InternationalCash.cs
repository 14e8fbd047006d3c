using System;
using System.Collections.Generic;
using System.Xml;

using Brinofen.NewPOS.Utilities;

namespace Brinofen.NewPOS.ReportClasses
{
	#region InternationalCash - A helper class to WWS-InternationalCash (Cashier Close with open and new gateway). - Derived from INewReport
	/// <summary>
	/// InternationalCash class - a report type class to WWS-InternationalCash (Cashier Close with open and new gateway).
	/// Derived from INewReport. Also has the actual XML parser in it.
	/// </summary>
	internal class InternationalCash : INewReport, IDisposable
	{
		#region Report Member Variables
		private	DateTime								_reportDate;
		private DateTime								_reportTime;
		private int										_registerId;
		private string									_filename;
		private string									_fileHash;
		private const POSState							_processPosState = POSState.POSClosed;
		private int										_posState;
		private SummaryType								_summaryType;

		private const NewPOSReport						_reportType = NewPOSReport.WWS_InternationalCash;
		private string									_businessDate = String.Empty;

		private Dictionary<string, InternationalItemDetail>	_items;						// List of Data inside of the report
		#endregion
		#region Constants
		private const string							_lastHeaderNode = "PosType";
		private const string							_xmlSearchInternationalCash = "dailyinternationalcashfile";
		#endregion

		#region INewReport Property Implementation
		/// <summary>
		/// Gets the Report's Date
		/// </summary>
		DateTime INewReport.ReportDate
		{
			get { return _reportDate; }
		}
		/// <summary>
		/// Gets the Report's Register Id
		/// </summary>
		int INewReport.RegisterId
		{
			get { return _registerId; }
		}
		/// <summary>
		/// Gets the Report's Filename
		/// </summary>
		string INewReport.Filename
		{
			get { return _filename; }
		}
		/// <summary>
		/// Gets the Report's File Hash
		/// </summary>
		string INewReport.FileHash
		{
			get { return _fileHash; }
		}
		/// <summary>
		/// Gets the Report's Type
		/// </summary>
		NewPOSReport INewReport.ReportType
		{
			get { return _reportType; }
		}
		/// <summary>
		/// Gets a count of items in the report's items collection.
		/// Used for validating that the report has something in it.
		/// </summary>
		int INewReport.ReportItemCount
		{
			get { return ((this._items == null) ? 0 : this._items.Count); }
		}
		#endregion

		/// <summary>
		/// Constructor to the class
		/// </summary>
		/// <param name="fileName"></param>
		public InternationalCash(string fileName)
		{
			_filename = fileName;
			_fileHash = MD5Hash.CreateHash(_filename);
		}

		/// <summary>
		/// IDispose method
		/// </summary>
		public void Dispose()
		{
			if (this._items != null)
			{
				this._items.Clear();
				this._items = null;
			}
		}

		/// <summary>
		/// Parse the Report using XML - results are populated in the report's member variables
		/// </summary>
		/// <returns>boolean</returns>
		bool INewReport.ParseReport()
		{
			string xmlData = NewPOS.ReadFile(this._filename);
			if (xmlData == String.Empty)
			{
				LogEvent.LogError("Error parsing report file:[{0}] of report type:[{1}]", this._filename, NewPOSReport.WWS_InternationalCash.ToString());
				return false;
			}	
			
			// read the report from the xml file
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.LoadXml(xmlData);

			XmlNode headerNode;
			if ((headerNode = XmlAccess.GetReportHeader(xmlDoc, _xmlSearchInternationalCash, ref this._registerId, ref this._posState, ref this._businessDate, ref this._reportDate, ref this._reportTime)) == null)
			{
				LogEvent.LogError("No header details in the XML report:[{0}] in file:[{1}]", NewPOSReport.WWS_InternationalCash.ToString(), this._filename);
				return false;
			}
			if (this._posState == (int)_processPosState)
			{
				_summaryType = SummaryType.Close;
			}
			else
			{
				_summaryType = SummaryType.Update;
            }
					
			// process cashout nodes
			this._items = new Dictionary<string, InternationalItemDetail>();
			bool parseForItems = false;
			foreach (XmlNode record in headerNode.ChildNodes)
			{
				if (parseForItems)
				{
					InternationalItemDetail.Parse(record, this._items);
				}
				else if (record.Name == _lastHeaderNode)
				{
					parseForItems = true;
				}
			}
			return true;
		}

		/// <summary>
		/// Add the report to the database
		/// </summary>
		/// <returns>boolean</returns>
		bool INewReport.AddReport()
		{
			bool newRecSet = false;
			bool result = true;
			
			if (this._posState != (int)_processPosState)  // only process a complete cashout file as they are all added as separate reports at the end of the shift
			{
				return true;
			}

			try
			{
				NewPOS.OpenConnection();
				NewPOS.BeginTransaction();

				// verify if the report has already been added
				if (!NewPOS.CheckUnique(this._registerId, this._reportDate, NewPOSReport.WWS_InternationalCash))
				{
					return true; // already added, nothing new to store
				}

				// add the header record
				NewPOS.AddRowDB(RecordType.Header, String.Empty, this._registerId, 0, this._reportDate, 0, 0, 0, 0, _businessDate, NewPOSReport.WWS_InternationalCash);

				// add each data record
				foreach (InternationalItemDetail detail in this._items.Values)
				{
					if ((detail.Amount != 0) || (detail.Quantity != 0))
					{
						NewPOS.AddRowDB(RecordType.Control, detail.Key, this._registerId, 0, this._reportDate, detail.Quantity, NewReports.ConvertAmount(detail.Amount, 1), NewReports.ConvertAmount(detail.Tax, 1), 0, detail.Name, NewPOSReport.WWS_InternationalCash);
						newRecSet = true; // indicate a new record was added
					}
					// also add any tax for this detail item
					if (detail.Tax != 0)
					{
						NewPOS.AddRowDB(RecordType.Control, detail.Key + "Tax", this._registerId, 0, this._reportDate, 0, NewReports.ConvertAmount(detail.Tax, 1), 0, 0, detail.Name, NewPOSReport.WWS_InternationalCash);
						newRecSet = true; // indicate a new record was added
					}
				}

				// add the day close record
				if (newRecSet)
				{
					NewPOS.AddRowDB(RecordType.Control, Brinofen.NewPOS.RecordSubType.DayClose, this._registerId, 0, this._reportDate, 0, 0, 0, 0, _businessDate, NewPOSReport.WWS_InternationalCash);
				}
			}
			catch (Exception ex)
			{
				LogEvent.LogException(ex, "Exception occurred adding NewPOS data from report type:[{0}].", NewPOSReport.WWS_InternationalCash.ToString());
				newRecSet = false;
				result = false;
			}
			finally
			{
				NewPOS.EndTransaction(newRecSet);
				NewPOS.CloseConnection();
			}
			
			return result; // new report set does not need to be in the database... just track and return for report completion
		}

		/// <summary>
		/// Adds the summary version of this report
		/// </summary>
		/// <returns>boolean</returns>
		bool INewReport.AddSummaryReport()
		{
			bool newRecSet = false;
			bool result = true;

			try
			{
				NewPOS.OpenConnection();
				NewPOS.BeginTransaction();

				// verify it hasn't been added
				if (!NewPOS.CheckUniqueSummary(this._summaryType, this._registerId, this._reportDate, this._reportTime, NewPOSReport.WWS_InternationalCash))
				{
					return true; // already added, nothing new to store
				}

				NewPOS.AddSummaryDB(SummaryRecordType.Summary, this._summaryType.ToString(), this._reportTime, this._registerId, 0, this._reportDate, 0, 0, 0, 0, String.Empty, NewPOSReport.WWS_InternationalCash, this._reportDate);

				// add each data record
				foreach (InternationalItemDetail detail in this._items.Values)
				{
					if ((detail.Amount != 0) || (detail.Quantity != 0))
					{
						NewPOS.AddSummaryDB(SummaryRecordType.Control, detail.Key, this._reportTime, this._registerId, 0, this._reportDate, detail.Quantity, NewReports.ConvertAmount(detail.Amount, 1), NewReports.ConvertAmount(detail.Tax, 1), 0, detail.Name, NewPOSReport.WWS_InternationalCash, this._reportDate);
						newRecSet = true; // indicate a new record was added
					}
					// also add any tax for this detail item
					if (detail.Tax != 0)
					{
						NewPOS.AddSummaryDB(SummaryRecordType.Control, detail.Key + "Tax", this._reportTime, this._registerId, 0, this._reportDate, 0, NewReports.ConvertAmount(detail.Tax, 1), 0, 0, detail.Name, NewPOSReport.WWS_InternationalCash, this._reportDate);
						newRecSet = true; // indicate a new record was added
					}
				}

				// add the day close event record
				if (newRecSet)
				{
					NewPOS.AddSummaryDB(SummaryRecordType.Event, Brinofen.NewPOS.RecordSubType.DayClose, this._reportTime, this._registerId, 0, this._reportDate, 0, 0, 0, 0, _businessDate, NewPOSReport.WWS_InternationalCash, this._reportDate);
				}

			}
			catch (Exception ex)
			{
				LogEvent.LogException(ex, "Exception occurred adding NewPOS data from report type:[{0}].", NewPOSReport.WWS_InternationalCash.ToString());
				newRecSet = false;
				result = false;
			}
			finally
			{
				NewPOS.EndTransaction(newRecSet);
				NewPOS.CloseConnection();
			}

			return result; // new report set does not need to be in the database... just track and return for report completion
		}
	}
	#endregion

	#region InternationalItemDetail - Helper class to the WWS-InternationalCash report
	/// <summary>
	/// Helper Class for WWS-InternationalCash - contains a key, quantity, amount, tax, and name for a subitem or miscellaneous item in the international cash file.
	/// </summary>
	internal class InternationalItemDetail
	{
		private string	_key;
		private int		_quantity;
		private int		_amount;
		private int		_tax;
		private string	_name;

		#region Properties
		/// <summary>
		/// Gets the key of the item
		/// </summary>
		public string Key
		{
			get { return this._key; }
		}
		/// <summary>
		/// Gets and adds the quantity from the file. The reason for the add is to support subitems that share the same XML node
		/// e.g. ServiceCashTax, ServiceCashTax1, ServiceCashTax2
		/// </summary>
		public int Quantity
		{
			get { return this._quantity; }
			set { this._quantity += value; }
		}
		/// <summary>
		/// Gets and adds the amount from the file. The reason for the add is to support subitems that share the same XML node
		/// e.g. ServiceCashTax, ServiceCashTax1, ServiceCashTax2
		/// </summary>
		public int Amount
		{
			get { return this._amount; }
			set { this._amount += value; }
		}
		/// <summary>
		/// Gets and adds the amount from the file. The reason for the add is to support subitems that share the same XML node
		/// e.g. ServiceCashTax, ServiceCashTax1, ServiceCashTax2
		/// </summary>
		public int Tax
		{
			get { return this._tax; }
			set { this._tax += value; }
		}
		/// <summary>
		/// Gets and sets the name of the item
		/// </summary>
		public string Name
		{
			get { return this._name; }
			set {  this._name = value; }
		}
		#endregion

		/// <summary>
		/// Constructor for the InternationalItemDetail. Provides default initializer for the class members (1 level).
		/// </summary>
		/// <param name="key">string key</param>
		/// <param name="quantity">int quantity</param>
		/// <param name="amount">int amount</param>
		/// <param name="tax">int tax</param>
		/// <param name="name">string name</param>
		public InternationalItemDetail(string key, int quantity, int amount, int tax, string name)
		{
			this._key = key;	
			this._quantity = quantity;
			this._amount = amount;
			this._tax = tax;
			this._name = name;
		}

		/// <summary>
		/// Parses a xml node - parses it into an InternationalItemDetail class (static method)
		/// </summary>
		/// <param name="detail">the xml node to be parsed</param>
		/// <param name="items">the output items collection</param>
		/// <returns>boolean</returns>
		public static bool Parse(XmlNode detail, Dictionary<string, InternationalItemDetail> items)
		{
			int quantity = 0, amount = 0, tax = 0;
			string name = String.Empty;

			string key = detail.Name;
			CombineSimilarKeys(ref key);	// strip any trailing subitem digits first so suffix checks match (e.g. ServiceCashTax1)

			if (CheckKeySuffix(ref key, "Quantity"))	// check to see if the nodename ends with "Quantity" and uses the key to determine quantity above
			{
				GetKeyValue(detail, out quantity);	// this is the value as there is only one node implied by the key
			}
			else if (CheckKeySuffix(ref key, "Amount"))
			{
				GetKeyValue(detail, out amount);
			}
			else if (CheckKeySuffix(ref key, "Tax"))
			{
				GetKeyValue(detail, out tax);
			}
			else 
			{
				CombineSimilarKeys(ref key);	// combine new gateway key together so multiple entries get added (e.g. ServiceCash, ServiceCash1, ServiceCash2 all combined into one key/item for reporting)

				GetAllKeyValues(detail, ref quantity, ref amount, ref tax, ref name);
			}

			if (!items.ContainsKey(key + name))
			{
				items.Add(key + name, new InternationalItemDetail(key, quantity, amount, tax, name));
			}
			else
			{
				if (amount != 0)
				{
					items[key + name].Amount = amount;
				}
				if (quantity != 0)
				{
					items[key + name].Quantity = quantity;
				}
				if (tax != 0)
				{
					items[key + name].Tax = tax;
				}
				if (name != String.Empty)
				{
					items[key + name].Name = name;
				}
			}
			return true;
		}
		/// <summary>
		/// Gets the value of an XML node. 
		/// </summary>
		/// <param name="keyDetail">XmlNode keydetail</param>
		/// <returns>boolean value indicating success (true)</returns>
		private static bool GetKeyValue(XmlNode keyDetail, out int value)
		{
			if (keyDetail.FirstChild == null || !Int32.TryParse(keyDetail.FirstChild.Value, out value))  // This is fast... as it pulls the children after the key was found. If no children, the value is zero
			{
				value = 0;
				return false;
			}
			return true;
		}
		/// <summary>
		/// gets the sub-data of an XML node, quantity, amount, tax, name and returns them in the previousy passed in variables with a boolean indicator.
		/// </summary>
		/// <param name="keyDetail">XmlNode keydetail containting the data</param>
		/// <param name="quantity">output quantity value</param>
		/// <param name="amount">output amount value</param>
		/// <param name="tax">output tax value</param>
		/// <param name="name">output name value</param>
		/// <returns>boolean indicator of the the operation was successful</returns>
		private static bool GetAllKeyValues(XmlNode keyDetail, ref int quantity, ref int amount, ref int tax, ref string name)
		{
			bool result = true;
			if (keyDetail.HasChildNodes)
			{
				switch (keyDetail.FirstChild.Name)
				{
					case "Quantity":						// used with credit card type nodes from old gateway format.
						result &= XmlAccess.GetNodeValue(keyDetail, "Quantity", ref quantity);
						result &= XmlAccess.GetNodeValue(keyDetail, "Amount", ref amount);
						result &= XmlAccess.GetNodeValue(keyDetail, "Tax", ref tax);
						break;
					case "csh_TenderName":					// used with new gateway from for tender counts
						result &= XmlAccess.GetNodeValue(keyDetail, "csh_TenderQty", ref quantity);
						result &= XmlAccess.GetNodeValue(keyDetail, "csh_TenderAmount", ref amount);
						result &= XmlAccess.GetNodeValue(keyDetail, "csh_TenderName", ref name);
						break;
					default:								// default uses all zeroes except for amount
						quantity = 0;
						tax = 0;
						result = GetKeyValue(keyDetail, out amount);
						break;
				}
			}
			else
			{
				quantity = 0;
				tax = 0;
				result = GetKeyValue(keyDetail, out amount);
			}
			return result;
		}
		/// <summary>
		/// Used by the GetKeyValue method to verify the key is a match to a provided string
		/// Modifies the value of key to a base key if there is a match. (e.g. ServiceCashTax returns "serviceCash")
		/// Used to pareparse the data. Return true if the search string matches.
		/// </summary>
		/// <param name="key"></param>
		/// <param name="searchString"></param>
		/// <returns></returns>
		private static bool CheckKeySuffix(ref string key, string searchString)
		{
			if (!key.EndsWith(searchString))
				return false;

			key = key.Substring(0, key.LastIndexOf(searchString));
			return true;
		}
		/// <summary>
		/// Uses regular expressions to modify item names in the key so that they collapse into one key. e.g. ServiceCash1 ... ServiceCash9 
		/// </summary>
		/// <param name="key"></param>
		private static void CombineSimilarKeys(ref string key)
		{
			System.Text.RegularExpressions.Regex match = new System.Text.RegularExpressions.Regex("[0-9]*$");
			if (match.IsMatch(key))
			{
				key = match.Replace(key, "");			// e.g. serviceCash1, serviceCash2, serviceCash9 all return seviceCash and are added together
				key = key.TrimEnd('_');					// remove any trailing underscores  e.g. ServiceCash_1, ServiceCash_2, ServiceCase_9 etc.
			}
		}
	}
	#endregion

	#region InternationalCashout - helper class to WWS_InternationCashout report type
	/// <summary>
	/// InternationalCashout class - a helper class for the InternationCashout report. Derived from INewReport.
	/// Contains one collection for the items that are in the international cash out file. A gateway file can have 0-9 cashouts in it.
	/// parses the XmlNode data that is passed to a set of InternationalCashoutItems (one for each cashout detected).
	/// </summary>
	internal class InternationalCashout : INewReport, IDisposable
	{
		#region Report Member Variables
		private	DateTime								_reportDate;
		private DateTime								_reportTime;
		private int										_registerId;
		private int										_posState;
		private string									_filename;
		private string									_fileHash;
		private const NewPOSReport						_reportType = NewPOSReport.WWS_InternationalCashout;
		private string									_businessDate = String.Empty;

		private Dictionary<short, InternationalCashoutItem>	_items; 
		#endregion

		#region Constants
		private const string							_xmlSearchCashout = "cashoutfile";
		private const string							_xmlSearchCashoutRecord = "cashoutfile/DrawerChangeOper_";
		private const int								_maxOperators = 100;		// maximum operators allowed for cashout
		#endregion

		#region INewReport Property Implementation
		/// <summary>
		/// Gets the Report's Date
		/// </summary>
		DateTime INewReport.ReportDate
		{
			get { return _reportDate; }
		}
		/// <summary>
		/// Gets the Report's Register Id
		/// </summary>
		int INewReport.RegisterId
		{
			get { return _registerId; }
		}
		/// <summary>
		/// Gets the Report's Filename
		/// </summary>
		string INewReport.Filename
		{
			get { return _filename; }
		}
		/// <summary>
		/// Gets the Report's File Hash
		/// </summary>
		string INewReport.FileHash
		{
			get { return _fileHash; }
		}
		/// <summary>
		/// Gets the Report's Type
		/// </summary>
		NewPOSReport INewReport.ReportType
		{
			get { return _reportType; }
		}
		/// <summary>
		/// Gets a count of items in the report's items collection.
		/// Used for validating that the report has something in it.
		/// </summary>
		int INewReport.ReportItemCount
		{
			get { return ((this._items == null) ? 0 : this._items.Count); }
		}
		#endregion

		/// <summary>
		/// Constructor for the class
		/// </summary>
		/// <param name="fileName"></param>
		public InternationalCashout(string fileName)
		{
			_filename = fileName;
			_fileHash = MD5Hash.CreateHash(_filename);
		}

		/// <summary>
		/// IDispose method for the class. Clears the items collection.
		/// </summary>
		public void Dispose()
		{
			if (this._items != null)
			{
				this._items.Clear();
				this._items = null;
			}
		}

		/// <summary>
		/// Parses the report's contents using XML. Examines each node of the xml file and parses out any DrawerChangeOp_X nodes
		/// </summary>
		/// <returns>boolean, indicating the method executed</returns>
		bool INewReport.ParseReport()
		{
			string xmlData = NewPOS.ReadFile(this._filename);
			if (xmlData == String.Empty)
			{
				LogEvent.LogError("Error parsing report file:[{0}] of report type:[{1}]", this._filename, NewPOSReport.WWS_InternationalCashout.ToString());
				return false;
			}	

			// read cashier entries from xml file
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.LoadXml(xmlData);
			
			this._items = new Dictionary<short, InternationalCashoutItem>();
			
			XmlNode cashoutNode = xmlDoc.SelectSingleNode(_xmlSearchCashout);
			if (cashoutNode == null)
			{
				return false;
			}

			// get the report time from the initial node as all cashouts after midnight use this time... cashiers that previously closed up will have stale times
			string value = String.Empty;
			XmlAccess.GetNodeValue(cashoutNode, "DateHourNow", ref value);
			_reportTime = DateTime.ParseExact(value, "yyyyMMddHHmmss", null);

			// parse each cashier up to the maximum number of cashiers (99)
			for (short cashier = 1; cashier < _maxOperators; cashier++)
			{
				try
				{
					XmlNode record = xmlDoc.SelectSingleNode(string.Concat(_xmlSearchCashoutRecord, cashier.ToString()));
					if (record == null)
					{
						break;
					}
					this._items.Add(cashier, new InternationalCashoutItem(record, cashier));

					// reflect the last updated registerId and REPORT date, although these should remain the same for all closes.
					this._registerId = this._items[cashier].RegisterId;
					this._reportDate = this._items[cashier].ReportDate;
				}
				catch (Exception ex)
				{
					LogEvent.LogException(ex, "Exception occurred parsing NewPOS data for report type:[{0}] Operator:[{1}] Register:[{2}].", NewPOSReport.WWS_InternationalCashout.ToString(), cashier, this._registerId);
				}
			}
			return true;
		}

		/// <summary>
		/// Adds the report to the NewPOS database. It iterates over the cashout item collection to add the individual cashout cashier's closes
		/// </summary>
		/// <returns>boolean indicating the update was a success</returns>
		bool INewReport.AddReport()
		{
			bool result = true;

			// add all the cashout items as a single report
			foreach (InternationalCashoutItem item in this._items.Values)
			{
				result &= item.AddItem();
			}
			return result;
		}

		/// <summary>
		/// Adds the summary version of the report to the NewPOS database
		/// </summary>
		/// <returns>boolean indicating the update was a success</returns>
		bool INewReport.AddSummaryReport()
		{
			bool result = true;

			// add all the cashout items as a single report
			foreach (InternationalCashoutItem item in this._items.Values)
			{
				result &= item.AddSummaryItem(this._reportTime);
			}
			return result;
		}
		
	}
	#endregion

	#region InternationalCashoutItem - Helper class to InternationalCashout repor type
	/// <summary>
	/// InternationalCashoutItem - a special helper class to the InternationalCashout report. Contains an embedded collection of InternationalItemDetails which
	/// are used for the actual parsing of different cashout nodes. This class handles all the details of a single cashout (cashup) from a DrawerChangeOper_X node
	/// </summary>
	internal class InternationalCashoutItem : IDisposable
	{
		#region Report Member Variables
		private string									_businessDate;
		private DateTime								_reportDate;
		private DateTime								_openTime;
		private DateTime								_closeTime;
		private int										_registerId;
		private int										_badgeNumber;
		private short									_closeNumber;

		private const NewPOSReport						_reportType = NewPOSReport.WWS_InternationalCashout;

		private Dictionary<string, InternationalItemDetail> _items;  // List of Data inside of the report
		#endregion

		#region Constants
		private const string							_lastHeaderNode = "PosType";
		#endregion

		#region Public Properties
		
		public DateTime ReportDate
		{
			get { return _reportDate; }
		}

		public DateTime OpenTime
		{
			get { return _openTime; }
		}

		public DateTime CloseTime
		{
			get { return _closeTime; }
		}

		public int RegisterId
		{
			get { return _registerId; }
		}

		public short CloseNumber
		{
			get { return _closeNumber; }
		}
		#endregion

		/// <summary>
		/// Constructor for the class. includes the cashout node to be parsed and the close number of the particular cashout close.
		/// </summary>
		/// <param name="cashoutNode">XmlNode of the particular closeout from within a cashout</param>
		/// <param name="closeNumber">short value indicating which cashout (close) the node above is</param>
		public InternationalCashoutItem(XmlNode cashoutNode, short closeNumber)
		{
			this._closeNumber = closeNumber;

			if (cashoutNode != null)
			{
				this._items = new Dictionary<string, InternationalItemDetail>();

				XmlAccess.GetNodeValue(cashoutNode, "PosNumber", ref this._registerId);
				XmlAccess.GetNodeValue(cashoutNode, "BusinessDate", ref this._businessDate);
				this._reportDate = DateTime.ParseExact(_businessDate, "yyyyMMdd", null);

				string dateValue = String.Empty;
				XmlAccess.GetNodeValue(cashoutNode, "csh_DrawerOpenDateTime", ref dateValue);
				this._openTime = DateTime.ParseExact(dateValue, "yyyyMMddHHmmss", null);

				XmlAccess.GetNodeValue(cashoutNode, "csh_DrawerCloseDateTime", ref dateValue);
				this._closeTime = DateTime.ParseExact(dateValue, "yyyyMMddHHmmss", null);

				XmlAccess.GetNodeValue(cashoutNode, "csh_BadgeNumber", ref this._badgeNumber);

				// process remaining cashout nodes
				bool parseForItems = false;
				foreach (XmlNode record in cashoutNode.ChildNodes )
				{
					if (parseForItems )
					{
						InternationalItemDetail.Parse(record, this._items);
					}
					else if (record.Name == _lastHeaderNode)
					{
						parseForItems = true;
					}									
				}
			}
		}

		/// <summary>
		/// IDispose method for the class. Releases items collection.
		/// </summary>
		public void Dispose()
		{
			if (this._items != null)
			{
				this._items.Clear();
				this._items = null;
			}
		}
		/// <summary>
		/// Adds each individual InternationalItemDetail to the NewPOS database for this particular cashout detail.
		/// </summary>
		/// <returns>boolean</returns>
		internal bool AddItem()
		{
			bool newRecSet = false;		// indicates a new record was added, used for success and also as the header indicator of what the totals are (e.g. only shown when there are records)
			bool result = true;			// return value only indicated a sql exception, not the records added.

			try
			{
				NewPOS.OpenConnection();
				NewPOS.BeginTransaction();

				if (!NewPOS.CheckUnique(this._registerId, this._closeTime , NewPOSReport.WWS_InternationalCashout))
				{
					return true; 
				}

				// add the header record
				NewPOS.AddRowDB(RecordType.Header, String.Empty, this._registerId, this._badgeNumber, this._closeTime, 0, 0, 0, 0, _businessDate, NewPOSReport.WWS_InternationalCashout);

				// add each data record
				foreach (InternationalItemDetail detail in this._items.Values)
				{
					string key = detail.Key.Replace("csh_" , "cashier_");
					if ((detail.Amount != 0) || (detail.Quantity != 0))
					{
						NewPOS.AddRowDB(RecordType.Control, key, this._registerId, this._badgeNumber, this._closeTime, detail.Quantity, NewReports.ConvertAmount(detail.Amount, 1), NewReports.ConvertAmount(detail.Tax, 1), 0, detail.Name, NewPOSReport.WWS_InternationalCashout);
						newRecSet = true; // indicate a new record was added
					}
					// also add any tax for this detail item
					if (detail.Tax != 0)
					{
						NewPOS.AddRowDB(RecordType.Control, key + "Tax", this._registerId, this._badgeNumber, this._closeTime, 0, NewReports.ConvertAmount(detail.Tax, 1), 0, 0, detail.Name, NewPOSReport.WWS_InternationalCashout);
						newRecSet = true; // indicate a new record was added
					}
				}

				// add the close event record (indicates the drawer number for this particular cashier ID)
				if (newRecSet)
				{
					NewPOS.AddRowDB(RecordType.Control, Brinofen.NewPOS.RecordSubType.CashierClose, this._registerId, this._badgeNumber, this._closeTime, 0, 0, 0, this._closeNumber, this._closeNumber.ToString(), NewPOSReport.WWS_InternationalCashout);
				}
			}
			catch (Exception ex)
			{
				LogEvent.LogException(ex, "Exception occurred adding NewPOS data from report type:[{0}].", NewPOSReport.WWS_InternationalCashout.ToString());
				newRecSet = false;
				result = false;
			}
			finally
			{
				NewPOS.EndTransaction(newRecSet);
				NewPOS.CloseConnection();
			}

			return result; // return value does not indicate new or duplicate record.
		}

		/// <summary>
		/// Duplicate of the above AddItem method except for the addition to the summary version of the database.
		/// </summary>
		/// <returns>boolean</returns>
		internal bool AddSummaryItem(DateTime reportTime)
		{
			bool newRecSet = false;		// indicates a new record was added, used for success and also as the header indicator of what the totals are (e.g. only shown when there are records)
			bool result = true;			// return value only indicated a sql exception, not the records added.

			try
			{
				NewPOS.OpenConnection();
				NewPOS.BeginTransaction();

				if (!NewPOS.CheckUniqueSummary(SummaryType.Close, this._registerId, this._closeTime, reportTime, NewPOSReport.WWS_InternationalCashout))
				{
					return true; 
				}

				// add the header record
				NewPOS.AddSummaryDB(SummaryRecordType.Summary, SummaryType.Close.ToString(), reportTime, this._registerId, this._badgeNumber, this._closeTime, 0, 0, 0, 0, String.Empty, NewPOSReport.WWS_InternationalCashout, this._reportDate);

				// add each data record
				foreach (InternationalItemDetail detail in this._items.Values)
				{
					string key = detail.Key.Replace("csh_", "cashier_");
					if ((detail.Amount != 0) || (detail.Quantity != 0))
					{
						NewPOS.AddSummaryDB(SummaryRecordType.Control, key, reportTime, this._registerId, this._badgeNumber, this._closeTime, detail.Quantity, NewReports.ConvertAmount(detail.Amount, 1), NewReports.ConvertAmount(detail.Tax, 1), 0, detail.Name, NewPOSReport.WWS_InternationalCashout, this._reportDate);
						newRecSet = true; // indicate a new record was added
					}
					// also add any tax for this detail item
					if (detail.Tax != 0)
					{
						NewPOS.AddSummaryDB(SummaryRecordType.Control, key + "Tax", reportTime, this._registerId, this._badgeNumber, this._closeTime, 0, NewReports.ConvertAmount(detail.Tax, 1), 0, 0, detail.Name, NewPOSReport.WWS_InternationalCashout, this._reportDate);
						newRecSet = true; // indicate a new record was added
					}
				}

				// add the close event record (indicates the drawer number for this particular cashier ID)
				if (newRecSet)
				{
					NewPOS.AddSummaryDB(SummaryRecordType.Event, Brinofen.NewPOS.RecordSubType.CashierClose, reportTime, this._registerId, this._badgeNumber, this._closeTime, 0, 0, 0, this._closeNumber, this._closeNumber.ToString(), NewPOSReport.WWS_InternationalCashout, this._reportDate);
				}
			}
			catch (Exception ex)
			{
				LogEvent.LogException(ex, "Exception occurred adding NewPOS data from report type:[{0}].", NewPOSReport.WWS_InternationalCashout.ToString());
				newRecSet = false;
				result = false;
			}
			finally
			{
				NewPOS.EndTransaction(newRecSet);
				NewPOS.CloseConnection();
			}

			return result; // return value does not indicate new or duplicate record.
		}
	}
	#endregion
}
