/*
 * Shared helpers and two report parsers for a point-of-sale data feed. EnumPosDBSetting reads a
 * section/variable attribute off an enum member, MD5Hash fingerprints a report file, and LogEvent
 * writes to the Windows event log; MD5Hash, NamedPipeClient, XmlAccess and the report classes log
 * their failures through LogEvent. NamedPipeClient exchanges a marshalled request structure with a
 * local pipe server, and XmlAccess reads header and field values out of XML with defaults.
 * AddOnSales and HourlySales share one lifecycle: the constructor hashes the file, ParseReport
 * fills the header fields and one item per record node, then AddReport and AddSummaryReport write
 * rows through NewPOS. Once a connection is opened, EndTransaction and CloseConnection run in a
 * finally block.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Text;
using System.Xml;
using System.IO;
using System.Security.Cryptography;
using System.IO.Pipes;
using System.Runtime.InteropServices;
using Brinofen.NewPOS.Utilities;

namespace Brinofen.NewPOS.Utilities
{
    #region POSDBSettings attribute
	/// <summary>
	/// Helper class used for EnumPosDBSetting
	/// </summary>
	class EnumPosDBSetting : Attribute
	{
		/// <summary>
		/// Both values are set only by the constructor and exposed read-only.
		/// </summary>
		private string _section;
		private string _variable;

		public string Section { get { return _section; } }
		public string Variable { get { return _variable; } }

		public EnumPosDBSetting(string section, string variable)
		{
			_section = section;
			_variable = variable;
		}

		/// <summary>
		/// Looks up the public field whose name equals setting.ToString(), which for an enum value
		/// is its member name, and returns the first EnumPosDBSetting on it. Returns null when T
		/// has no such field, for example an enum value not defined as a member, whose ToString is
		/// its number, or when the member carries no attribute.
		/// </summary>
		public static EnumPosDBSetting GetAttribute<T>(T setting)
		{
			var field = typeof(T).GetField(setting.ToString());
			if (field != null)
			{
				Object[] settings = field.GetCustomAttributes(typeof(EnumPosDBSetting), true);

				if (settings != null && settings.Length > 0)
				{
					return (EnumPosDBSetting)settings[0];
				}
			}

			return null;
		}
    }
	#endregion
}
namespace Brinofen.NewPOS.Utilities
{
    #region MD5Hash
	/// <summary>
    /// MD5Hash calculator
    /// </summary>
    class MD5Hash
    {
        /// <summary>
	    /// Return MD5 FileName Hash
        /// </summary>
        /// <param name="fileName">FileName</param>
        /// <returns>fileName MD5 hash</returns>
        public static string CreateHash(string fileName)
        {
            // Callers get this empty string on any failure, such as a missing or locked file, with
            // the exception logged; both report constructors store it as FileHash unchecked.
            string hashValue = String.Empty;

            try
            {
                byte[] hash;
                // Opened read-only and disposed by the using block, so the handle is released even
                // if hashing throws.
                using (FileStream fstream = new FileStream(fileName, FileMode.Open, FileAccess.Read))
                {
                    System.Security.Cryptography.MD5CryptoServiceProvider md5 = new System.Security.Cryptography.MD5CryptoServiceProvider();
                    hash = md5.ComputeHash(fstream);
                    hashValue = new System.Text.ASCIIEncoding().GetString(hash);
                }
            }
            catch(Exception ex)
            {                
                LogEvent.LogException(ex, "Exception occurred getting a MD5 hash of file:[{0}]", fileName);
            }
            return hashValue;
        }
    }
	
	#endregion    
}
namespace Brinofen.NewPOS.Utilities
{
    #region Event Log

    /// <summary>
    /// Static wrappers over EventLog.WriteEntry with the source name "MxLiveLink"; the level
    /// helpers differ only in the entry type they pass.
    /// </summary>
    class LogEvent
    {
        /// <summary>
        /// Formatting and writing both sit inside the try, so any exception from either is
        /// swallowed and the entry is simply lost; logging never throws to the caller.
        /// </summary>
        public static void Log(EventLogEntryType logType, string format, params object[] args)
        {
            try
            {
                EventLog.WriteEntry("MxLiveLink", String.Format(format, args), logType);
            }
            catch
            { }
        }

        public static void LogInfo(string format, params object[] args)
        {
            Log(EventLogEntryType.Information, format, args);
        }

        public static void LogWarning(string format, params object[] args)
        {
            Log(EventLogEntryType.Warning, format, args);
        }

        public static void LogError(string format, params object[] args)
        {
            Log(EventLogEntryType.Error, format, args);
        }

        /// <summary>
        /// Builds one message from the caller's formatted text, a blank line, and ex.ToString()
        /// with type, message and stack trace, then logs it as Error. The 1024 is only the
        /// builder's starting capacity.
        /// </summary>
        public static void LogException(Exception ex, string format, params object[] args)
        {
            StringBuilder strBuilder = new StringBuilder(1024);

            strBuilder.AppendFormat(format, args);
            strBuilder.AppendFormat("\n\nException:\n\n{0}", ex.ToString());

            Log(EventLogEntryType.Error, strBuilder.ToString());
        }
    }
    #endregion
}
namespace Brinofen.NewPOS.Utilities
{
	#region NamedPipeClient
	/// <summary>
	/// Client side of a fixed-size exchange: the request structure goes out as its raw marshalled
	/// bytes, and the reply must be exactly as many bytes, which then overwrite the same structure.
	/// </summary>
	class NamedPipeClient
	{
		/// <summary>
		/// How long to wait for NewCMU to accept the pipe connection.
		/// </summary>
		private const int ConnectTimeout = 2000;

		/// <summary>
		/// Sends the request to NewCMU over the named pipe and reads its reply, the same structure
		/// filled in, back into request. False means only that the pipe exchange failed; the
		/// request's ResponseCode then holds MXRESPONSE_TRANSMISSION_ERROR.
		/// </summary>
		public static bool RequestData(string pipename, ref MxServerRequest request)
		{
			try
			{
				// "." is the local machine; InOut lets one stream carry both the request and the
				// reply.
				using (NamedPipeClientStream pipe = new NamedPipeClientStream(".", pipename, PipeDirection.InOut))
				{
					// Connect throws if the server doesn't accept in time; the catch below turns
					// that into a false return.
					pipe.Connect(ConnectTimeout);

					byte[] data = StructureToByteArray(request);
					pipe.Write(data, 0, data.Length);
					// Flushed before reading so the whole request reaches the server before
					// waiting on its reply.
					pipe.Flush();

					// Sized from the request because the server returns the same structure; bytes
					// beyond this length are not read.
					byte[] reply = new byte[data.Length];
					int total = 0;
					int read;
					// Read may return fewer bytes than asked, so the loop continues until the
					// buffer is full; a return of 0 means the server closed its end. Example: a
					// 512-byte reply arriving as 300 then 212 bytes ends with total 512.
					while (total < reply.Length && (read = pipe.Read(reply, total, reply.Length - total)) > 0)
					{
						total += read;
					}
					// A short reply becomes an exception so it takes the same logging and
					// error-code path instead of unmarshalling a partly filled buffer.
					if (total < reply.Length)
					{
						throw new IOException(String.Format("NewCMU closed the pipe after ({0}) of ({1}) reply bytes.", total, reply.Length));
					}

					// Rebuilds request from the reply bytes, so the caller sees the server's
					// values through the ref parameter.
					ByteArrayToStructure(reply, ref request);
				}
				return true;
			}
			catch (Exception ex)
			{
				LogEvent.LogException(ex, "Exception occurred requesting data from NewCMU over pipe:[{0}].", pipename);
				request.ResponseCode = (int)MxResponseCode.MXRESPONSE_TRANSMISSION_ERROR;
				return false;
			}
		}

		/// <summary>
		/// Copies the structure into unmanaged memory using its marshalling layout, then into a
		/// byte array of Marshal.SizeOf bytes, giving the exact byte form that is written to the
		/// pipe.
		/// </summary>
		private static byte[] StructureToByteArray(MxServerRequest obj)
		{
			int len = Marshal.SizeOf(obj);
			byte[] bytearray = new byte[len];

			IntPtr i = Marshal.AllocHGlobal(len);
			Marshal.StructureToPtr(obj, i, true);
			Marshal.Copy(i, bytearray, 0, len);
			Marshal.FreeHGlobal(i);

			return bytearray;
		}

		/// <summary>
		/// Reverse of StructureToByteArray: copies the first SizeOf bytes into unmanaged memory,
		/// builds a new structure from them and assigns it back through obj. The array must hold at
		/// least SizeOf bytes, which RequestData guarantees by sizing and filling reply from the
		/// request length.
		/// </summary>
		private static void ByteArrayToStructure(byte[] bytearray, ref MxServerRequest obj)
		{
			int len = Marshal.SizeOf(obj);
			
			IntPtr i = Marshal.AllocHGlobal(len);
			Marshal.Copy(bytearray, 0, i, len);
			obj = (MxServerRequest)Marshal.PtrToStructure(i, obj.GetType());

			Marshal.FreeHGlobal(i);
		}
	}
	#endregion
}
namespace Brinofen.NewPOS.Utilities
{
    #region XmlAccess
    /// <summary>
    /// Static readers that take values from XML by XPath and fall back to defaults; of its methods
    /// only GetReportHeader lets exceptions reach the caller.
    /// </summary>
    class XmlAccess
    {
        /// <summary>
        /// For callers that don't need the generation time; the parsed DateHourNow value is
        /// discarded.
        /// </summary>
        internal static XmlNode GetReportHeader(XmlDocument doc, string xmlSearch, ref int registerId, ref int posState, ref string businessDate, ref DateTime reportDate)
        {
            DateTime reportGenTime = DateTime.MinValue;
            return GetReportHeader(doc, xmlSearch, ref registerId, ref posState, ref businessDate, ref reportDate, ref reportGenTime);
        }

        /// <summary>
        /// Finds the header element by xmlSearch and reads PosNumber, PosState, BusinessDate and
        /// DateHourNow from its children, each falling back to 0 or an empty string. Returns null,
        /// leaving every ref untouched, when the header element is absent. BusinessDate must be
        /// exactly eight digits (yyyyMMdd) and DateHourNow fourteen (yyyyMMddHHmmss); an empty,
        /// null or differently shaped value makes ParseExact throw, and nothing here catches it.
        /// </summary>
        internal static XmlNode GetReportHeader(XmlDocument doc, string xmlSearch, ref int registerId, ref int posState, ref string businessDate, ref DateTime reportDate, ref DateTime reportGenTime)
        {
            XmlNode parentNode;
            if ((parentNode = doc.SelectSingleNode(xmlSearch)) == null)
                return null;
            string reportGenTimeString = string.Empty;
            XmlAccess.GetNodeValue(parentNode, "PosNumber", ref registerId);
            XmlAccess.GetNodeValue(parentNode, "PosState", ref posState);
            XmlAccess.GetNodeValue(parentNode, "BusinessDate", ref businessDate);
            XmlAccess.GetNodeValue(parentNode, "DateHourNow", ref reportGenTimeString);
            // A null format provider makes ParseExact use the current culture.
            reportDate = DateTime.ParseExact(businessDate, "yyyyMMdd", (System.IFormatProvider)null);
            reportGenTime = DateTime.ParseExact(reportGenTimeString, "yyyyMMddHHmmss", (System.IFormatProvider)null);
            return parentNode;
        }

        internal static bool GetNodeValue(XmlNode currentNode, string searchPath, ref int value)
        {
            return XmlAccess.GetNodeValue(currentNode, searchPath, ref value, 0);
        }

        /// <summary>
        /// Reads the text through the string overload, which returns true even for an absent node,
        /// so the false branch here is reached only when that lookup throws. Absent or empty text
        /// takes the IsNullOrEmpty path and yields defaultValue with true. Non-numeric text such as
        /// "12a" makes int.Parse throw, which is logged and yields defaultValue with false.
        /// </summary>
        internal static bool GetNodeValue(XmlNode currentNode, string searchPath, ref int value, int defaultValue)
        {
            bool flag = true;
            try
            {
                string str = string.Empty;
                if (!XmlAccess.GetNodeValue(currentNode, searchPath, ref str))
                {
                    value = defaultValue;
                    return false;
                }
                value = string.IsNullOrEmpty(str) ? defaultValue : int.Parse(str);
            }
            catch (Exception ex)
            {
                value = defaultValue;
                flag = false;
                LogEvent.LogException(ex, "Exception occurred searching current node for:[{0}], using default value:[{1}].", new object[2]
                {
                    searchPath,
                    defaultValue
                });
            }
            return flag;
        }

        internal static bool GetNodeValue(XmlNode currentNode, string searchPath, ref string value)
        {
            return XmlAccess.GetNodeValue(currentNode, searchPath, ref value, String.Empty);
        }

        /// <summary>
        /// Takes the Value of the node's first child, which is the text for an element like
        /// &lt;PosState&gt;3&lt;/PosState&gt;. An absent node or an empty element leaves
        /// defaultValue, while a first child that is itself an element has a null Value, so value
        /// becomes null. Returns false only when the lookup throws, for instance on an invalid
        /// XPath.
        /// </summary>
        internal static bool GetNodeValue(XmlNode currentNode, string searchPath, ref string value, string defaultValue)
        {
            bool flag = true;
            string str = defaultValue;
            try
            {
                XmlNode xmlNode = currentNode.SelectSingleNode(searchPath);
                if (xmlNode != null && xmlNode.HasChildNodes)
                    str = xmlNode.ChildNodes.Item(0).Value;
            }
            catch (Exception ex)
            {
                value = defaultValue;
                flag = false;
                LogEvent.LogException(ex, "Exception occurred searching current node for:[{0}], using default value:[{1}].", new object[2]
                {
                    searchPath,
                    defaultValue
                });
            }
            // Assigned after the try so value is set on every path; after an exception str still
            // holds defaultValue.
            value = str;
            return flag;
        }
    }
    #endregion
}
namespace Brinofen.NewPOS.ReportClasses
{
    #region AddOnSales
    /// <summary>
    /// Add-on sales report built from an AddonFile document, with one AddOnSalesItem per AddonItem
    /// node. AddReport and AddSummaryReport rely on the header fields and _items that ParseReport
    /// fills.
    /// </summary>
    class AddOnSales : INewReport, IDisposable
    {
        private List<AddOnSalesItem> _items;
        private DateTime _reportDate;
        private DateTime _reportTime;
        private int _registerId;
        private string _filename;
        private string _fileHash;

        private const NewPOSReport _reportType = NewPOSReport.WWS_AddOnSales;
        private const POSState _processPosState = POSState.POSClosed;

        private int _posState;
        private string _businessDate = string.Empty;
        private SummaryType _summaryType;

        private const string _xmlSearchAddOnSales = "AddonFile";
        private const string _xmlSearchAddOnSalesRecord = "AddonFile/AddonItem";

        DateTime INewReport.ReportDate
        {
            get
            {
                return this._reportDate;
            }
        }

        int INewReport.RegisterId
        {
            get
            {
                return this._registerId;
            }
        }

        string INewReport.Filename
        {
            get
            {
                return this._filename;
            }
        }

        string INewReport.FileHash
        {
            get
            {
                return this._fileHash;
            }
        }

        NewPOSReport INewReport.ReportType
        {
            get
            {
                return NewPOSReport.WWS_AddOnSales;
            }
        }

        int INewReport.ReportItemCount
        {
            get
            {
                // Returns 0 before ParseReport, after a failed parse and after Dispose, since
                // _items is null in each case.
                if (this._items == null)
                    return 0;
                return this._items.Count;
            }
        }

        /// <summary>
        /// Hashes the file as soon as the report object is created.
        /// </summary>
        public AddOnSales(string fileName)
        {
            this._filename = fileName;
            this._fileHash = MD5Hash.CreateHash(this._filename);
        }

        /// <summary>
        /// The null check makes a second Dispose call harmless; ReportItemCount returns 0
        /// afterwards.
        /// </summary>
        public void Dispose()
        {
            if (this._items == null)
                return;
            this._items.Clear();
            this._items = (List<AddOnSalesItem>)null;
        }

        bool INewReport.ParseReport()
        {
            // Empty content is logged and rejected before LoadXml; malformed XML still makes
            // LoadXml throw, and this method does not catch it.
            string xmlData = NewPOS.ReadFile(this._filename);
            if (xmlData == String.Empty)
            {
                LogEvent.LogError("Error parsing report file:[{0}] of report type:[{1}]", this._filename, NewPOSReport.WWS_AddOnSales.ToString());
                return false;
            }
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(xmlData);

            if (XmlAccess.GetReportHeader(xmlDocument, _xmlSearchAddOnSales, ref this._registerId, ref this._posState, ref this._businessDate, ref this._reportDate, ref this._reportTime) == null)
            {
                LogEvent.LogError("No header details in the XML report:[{0}] in file:[{1}]", NewPOSReport.WWS_AddOnSales.ToString(), this._filename);
                return false;
            }

            // PosState 10 gives a Close summary; any other value, including 0 from a missing
            // PosState node, gives Update.
            if (this._posState == 10)
                this._summaryType = SummaryType.Close;
            else
                this._summaryType = SummaryType.Update;

            // Created only after a header is found, so a failed parse leaves _items null.
            this._items = new List<AddOnSalesItem>();

            // Each AddonItem under AddonFile becomes one item in document order; none found gives
            // an empty list and the parse still succeeds.
            XmlNodeList mainMessageNodes = xmlDocument.SelectNodes(_xmlSearchAddOnSalesRecord);
            if (mainMessageNodes.Count >= 0)
            {
                foreach (XmlNode addOnSalesNode in mainMessageNodes)
                    this._items.Add(new AddOnSalesItem(addOnSalesNode));
            }
            return true;
        }

        bool INewReport.AddReport()
        {
            // flag1 goes to EndTransaction and turns true only when at least one item writes a
            // row; flag2 is the result and turns false only on an exception.
            bool flag1 = false;
            bool flag2 = true;

            // Detail rows are written only for PosState 10; for any other state this returns true
            // without opening a connection.
            if (this._posState != 10)
                return true;

            try
            {
                NewPOS.OpenConnection();
                NewPOS.BeginTransaction();

                // When CheckUnique returns false nothing is written and the method still returns
                // true; the finally block ends the transaction with flag1 false.
                if (!NewPOS.CheckUnique(this._registerId, this._reportDate, NewPOSReport.WWS_AddOnSales))
                    return true;
                // One header row with zero amounts precedes the item rows.
                NewPOS.AddRowDB(RecordType.Header, string.Empty, this._registerId, 0, this._reportDate, 0.0M, 0.0M, 0.0M, 0, string.Empty, NewPOSReport.WWS_AddOnSales);

                // Loop through all the items and add them to the POS data table
                foreach (AddOnSalesItem itemData in this._items)
                {
                    if (itemData.AddItem(this._registerId, this._reportDate, NewPOSReport.WWS_AddOnSales))
                        flag1 = true;
                }

                // Returning inside the try still runs the finally block, so the transaction is
                // ended and the connection closed on this path too.
                return true;
            }
            catch (Exception ex)
            {

                LogEvent.LogException(ex, "Exception occurred adding NewPOS data from report type:[{0}] for business date:[{1}]", NewPOSReport.WWS_AddOnSales.ToString(), this._businessDate);

                flag1 = false;
                flag2 = false;
            }
            finally
            {
                NewPOS.EndTransaction(flag1);
                NewPOS.CloseConnection();
            }

            return flag2;
        }

        /// <summary>
        /// Unlike AddReport this runs for every PosState; the _summaryType chosen in ParseReport is
        /// passed to CheckUniqueSummary and stored as the header's text, alongside the report time
        /// read from DateHourNow.
        /// </summary>
        bool INewReport.AddSummaryReport()
        {
            bool flag1 = false;
            bool flag2 = true;

            try
            {
                NewPOS.OpenConnection();
                NewPOS.BeginTransaction();

                if (!NewPOS.CheckUniqueSummary(this._summaryType, this._registerId, this._reportDate, this._reportTime, NewPOSReport.WWS_AddOnSales))
                    return true;
                NewPOS.AddSummaryDB(SummaryRecordType.Summary, this._summaryType.ToString(), this._reportTime, this._registerId, 0, this._reportDate,
                                    0.0M, 0.0M, 0.0M, 0, string.Empty, NewPOSReport.WWS_AddOnSales, this._reportDate);

                // Loop through all the items and add them to the POS data table
                foreach (AddOnSalesItem itemData in this._items)
                {
                    //add to the main table along with setting the business date.
                    if (itemData.AddSummaryItem(this._reportTime, this._registerId, this._reportDate, NewPOSReport.WWS_AddOnSales))
                        flag1 = true;
                }

                return true;
            }
            catch (Exception ex)
            {

                LogEvent.LogException(ex, "Exception occurred adding NewPOS data from report type:[{0}] for business date:[{1}]", NewPOSReport.WWS_AddOnSales.ToString(), this._businessDate);

                flag1 = false;
                flag2 = false;
            }
            finally
            {
                NewPOS.EndTransaction(flag1);
                NewPOS.CloseConnection();
            }

            return flag2;
        }
    }

    /// <summary>
	/// PosRoot/ADDONFILE/ADDONITEM for current/adjustment day
	/// </summary>
	class AddOnSalesItem
	{
		private int _keyPosition;
		private int _menuItemCode;
		private int _menuItemCategory;
		private int _typeOfPromotion;
		private int _salesQtyPromotion;
		private int _addOnQty;
		private int _addOnAmount;
		private int _addOnTransactions;


        /// <summary>
        /// Reads one AddonItem node; each ads_ child that is missing, empty or non-numeric leaves
        /// its field 0, and the non-numeric case also logs an exception.
        /// </summary>
        public AddOnSalesItem(XmlNode addOnSalesNode)
		{
			Brinofen.NewPOS.Utilities.XmlAccess.GetNodeValue(addOnSalesNode, "ads_KeyPosition", ref this._keyPosition);
			Brinofen.NewPOS.Utilities.XmlAccess.GetNodeValue(addOnSalesNode, "ads_MenuItemCode", ref this._menuItemCode);
			Brinofen.NewPOS.Utilities.XmlAccess.GetNodeValue(addOnSalesNode, "ads_MenuItemCategory", ref this._menuItemCategory);
			Brinofen.NewPOS.Utilities.XmlAccess.GetNodeValue(addOnSalesNode, "ads_TypeOfPromotion", ref this._typeOfPromotion);
			Brinofen.NewPOS.Utilities.XmlAccess.GetNodeValue(addOnSalesNode, "ads_SalesQtyPromotion", ref this._salesQtyPromotion);
			Brinofen.NewPOS.Utilities.XmlAccess.GetNodeValue(addOnSalesNode, "ads_AddOnQty", ref this._addOnQty);
			Brinofen.NewPOS.Utilities.XmlAccess.GetNodeValue(addOnSalesNode, "ads_AddOnAmount", ref this._addOnAmount);
			Brinofen.NewPOS.Utilities.XmlAccess.GetNodeValue(addOnSalesNode, "ads_AddOnTransactions", ref this._addOnTransactions);
		}

        /// <summary>
        /// Writes a product row only when quantity or amount is non-zero and returns whether it
        /// did, which is what lets the caller's flag1 turn true. Example: qty 0 and amount 0 writes
        /// nothing and returns false, while qty 0 and amount 150 writes a row with quantity 0. The
        /// menu item code goes in both as a number and as its decimal string.
        /// </summary>
        public bool AddItem(int registerId, DateTime businessDate, NewPOSReport reportType)
		{
			if(this._addOnQty != 0 || this._addOnAmount != 0 )
			{
                NewPOS.AddRowDB(RecordType.Product, ProductRecordType.AddOnItem, registerId, 0, businessDate, (decimal)this._addOnQty,
                                    NewReports.ConvertAmount(this._addOnAmount, 1), 0.0M, this._menuItemCode, this._menuItemCode.ToString(), reportType);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Same non-zero filter as AddItem, writing a summary product row that carries the report
		/// time and passes businessDay as both date arguments.
		/// </summary>
		public bool AddSummaryItem(DateTime reportTime, int registerId, DateTime businessDay, NewPOSReport reportType)
		{
			if(this._addOnQty != 0 || this._addOnAmount != 0 )
			{
                NewPOS.AddSummaryDB(SummaryRecordType.Product, ProductRecordType.AddOnItem, reportTime, registerId, 0, businessDay,
                                        (decimal)this._addOnQty,
                                        NewReports.ConvertAmount(this._addOnAmount, 1), 0.0M, this._menuItemCode, this._menuItemCode.ToString(), reportType, businessDay);
				return true;
			}
			return false;
		}
    }
    #endregion
}
namespace Brinofen.NewPOS.ReportClasses
{
    #region HourlySales
    /// <summary>
    /// Hourly sales report built from an hourlysales document, with one HourlySalesItem per
    /// hsa_Record node; each record's PeriodStartTime is joined to the business date to date its
    /// rows.
    /// </summary>
    class HourlySales : INewReport, IDisposable
    {
        private List<HourlySalesItem> _items;
        private DateTime _reportDate;
        private DateTime _reportTime;
        private int _registerId;
        private string _filename;
        private string _fileHash;

        private const NewPOSReport _reportType = NewPOSReport.WWS_HourlySales;
        private const POSState _processPosState = POSState.POSClosed;

        private int _posState;
        private string _businessDate = string.Empty;
        private SummaryType _summaryType;

        private const string _xmlSearchHourlySales = "hourlysales";
        private const string _xmlSearchHourlySalesRecord = "hourlysales/hsa_Record";

        DateTime INewReport.ReportDate
        {
            get
            {
                return this._reportDate;
            }
        }

        int INewReport.RegisterId
        {
            get
            {
                return this._registerId;
            }
        }

        string INewReport.Filename
        {
            get
            {
                return this._filename;
            }
        }

        string INewReport.FileHash
        {
            get
            {
                return this._fileHash;
            }
        }

        NewPOSReport INewReport.ReportType
        {
            get
            {
                return NewPOSReport.WWS_HourlySales;
            }
        }

        int INewReport.ReportItemCount
        {
            get
            {
                if (this._items == null)
                    return 0;
                return this._items.Count;
            }
        }

        public HourlySales(string fileName)
        {
            this._filename = fileName;
            this._fileHash = MD5Hash.CreateHash(this._filename);
        }

        public void Dispose()
        {
            if (this._items == null)
                return;

            this._items.Clear();
            this._items = (List<HourlySalesItem>)null;
        }

        bool INewReport.ParseReport()
        {
            // Created before the file is read, so _items is an empty list rather than null even
            // when parsing fails below.
            this._items = new List<HourlySalesItem>();

            string xmlData = NewPOS.ReadFile(this._filename);
            if (xmlData == String.Empty)
            {
                LogEvent.LogError("Error parsing report file:[{0}] of report type:[{1}]", this._filename, NewPOSReport.WWS_HourlySales.ToString());
                return false;
            }
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(xmlData);
            if (XmlAccess.GetReportHeader(xmlDocument, _xmlSearchHourlySales, ref this._registerId, ref this._posState, ref this._businessDate, ref this._reportDate, ref this._reportTime) == null)
            {
                LogEvent.LogError("No header details in the XML report:[{0}] in file:[{1}]", NewPOSReport.WWS_HourlySales.ToString(), this._filename);
                return false;
            }

            if (this._posState == 10)
                this._summaryType = SummaryType.Close;
            else
                this._summaryType = SummaryType.Update;

            XmlNodeList mainMessageNodes = xmlDocument.SelectNodes(_xmlSearchHourlySalesRecord);
            if (mainMessageNodes.Count >= 0)
            {
                foreach (XmlNode menuItemsNode in mainMessageNodes)
                    this._items.Add(new HourlySalesItem(menuItemsNode));
            }
            return true;
        }

        /// <summary>
        /// Periods are walked from last to first. With PosState 10 every period is written;
        /// otherwise later periods are passed over until one reports HasSales, that period only
        /// switches hasSales on, and every earlier period is written. Example with four periods
        /// where only index 2 has sales: index 3 is passed over, index 2 sets hasSales, and indexes
        /// 1 and 0 are written.
        /// </summary>
        bool INewReport.AddReport()
        {
            bool flag1 = false;
            bool flag2 = true;

            try
            {
                NewPOS.OpenConnection();
                NewPOS.BeginTransaction();

                int showOnlyNetSales;
                // Both settings are read once per call and handed to every item; 0 and "N" are the
                // defaults passed in.
                Brinofen.NewPOS.Configuration.PosDBSettings.GetSetting(Brinofen.NewPOS.Configuration.PosDBSettings.Setting.NetSalesCashReportStyle, out showOnlyNetSales, 0);

                string menuPriceBasis;
                Brinofen.NewPOS.Configuration.PosDBSettings.GetSetting(Brinofen.NewPOS.Configuration.PosDBSettings.Setting.MenuPriceBasis, out menuPriceBasis, "N");
                bool hasSales = false;

                if (this._posState == 10)
                    hasSales = true;

                for (int periodCount = this._items.Count - 1; periodCount >= 0; periodCount--)
                {
                    if (hasSales)
                    {
                        // PeriodStartTime must be four digits (HHmm) so that, appended to the
                        // eight-digit business date, the twelve characters match the format;
                        // "0930" gives 09:30 on the business date. Any other shape throws, is
                        // caught below and fails the whole report.
                        DateTime businessDay = DateTime.ParseExact(this._businessDate + this._items[periodCount].PeriodStartTime , "yyyyMMddHHmm",
                                                (System.IFormatProvider)null);

                        if (this._items[periodCount].AddItem(this._registerId, businessDay, this._businessDate, NewPOSReport.WWS_HourlySales, showOnlyNetSales, menuPriceBasis))
                            flag1 = true;
                    }
                    else
                        hasSales = this._items[periodCount].HasSales;
                }

                return true;
            }
            catch (Exception ex)
            {

                LogEvent.LogException(ex, "Exception occurred adding NewPOS data from report type:[{0}] for business date:[{1}]", NewPOSReport.WWS_HourlySales.ToString(), this._businessDate);

                flag1 = false;
                flag2 = false;
            }
            finally
            {
                NewPOS.EndTransaction(flag1);
                NewPOS.CloseConnection();
            }

            return flag2;
        }

        /// <summary>
        /// Every period is written, newest first, starting with the summary type from ParseReport.
        /// A period that has sales is written with the type in force before the switch, so only
        /// earlier periods get Close, and since _summaryType is a field, Close also stays set on
        /// the object after this call.
        /// </summary>
        bool INewReport.AddSummaryReport()
        {
            bool flag1 = false;
            bool flag2 = true;

            try
            {
                NewPOS.OpenConnection();
                NewPOS.BeginTransaction();

                int showOnlyNetSales;
                Brinofen.NewPOS.Configuration.PosDBSettings.GetSetting(Brinofen.NewPOS.Configuration.PosDBSettings.Setting.NetSalesCashReportStyle, out showOnlyNetSales, 0);

                string menuPriceBasis;
                Brinofen.NewPOS.Configuration.PosDBSettings.GetSetting(Brinofen.NewPOS.Configuration.PosDBSettings.Setting.MenuPriceBasis, out menuPriceBasis, "N");

                //loop backwards over the periods, switching to a close summary once a period with sales is found.
                for (int periodCount = this._items.Count - 1; periodCount >= 0; periodCount--)
                {
                    // Same four-digit PeriodStartTime rule as in AddReport; a bad value throws and
                    // fails the whole summary.
                    DateTime businessDay = DateTime.ParseExact(this._businessDate + this._items[periodCount].PeriodStartTime, "yyyyMMddHHmm",
                                            (System.IFormatProvider)null);

                    if (this._items[periodCount].AddSummaryItem(this._summaryType, this._reportTime, this._registerId, businessDay, NewPOSReport.WWS_HourlySales, this._reportDate, showOnlyNetSales, menuPriceBasis))
                        flag1 = true;
                    if (_items[periodCount].HasSales)
                        this._summaryType = SummaryType.Close;
                }

                return true;
            }
            catch (Exception ex)
            {

                LogEvent.LogException(ex, "Exception occurred adding NewPOS data from report type:[{0}] for business date:[{1}]", NewPOSReport.WWS_HourlySales.ToString(), this._businessDate);

                flag1 = false;
                flag2 = false;
            }
            finally
            {
                NewPOS.EndTransaction(flag1);
                NewPOS.CloseConnection();
            }

            return flag2;
        }
    }
    #endregion
}
