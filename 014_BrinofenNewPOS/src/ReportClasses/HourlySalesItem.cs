/*
 * Holds one daypart's hourly sales figures read from an XML node and writes them as database rows.
 * The constructor fills every field from same-named child elements; AddItem writes detail rows and
 * AddSummaryItem writes summary rows. Both writers split the figures into three service groups
 * (product, non-product, drive-thru), each keyed by its own transaction id and written only if
 * that id is not yet stored, plus one labor row. HasSales lets callers skip hours that had no
 * sales.
 */
using System;
using System.Xml;

using Brinofen.NewPOS.Utilities;
using Brinofen.NewPOS.Configuration;

namespace Brinofen.NewPOS.ReportClasses
{
	#region HourlySalesItem - helper class to WWS_HourlySales report
	/// <summary>
	/// Class to Parse header data and individual hourly sales records from the DaypartSalesNode.
	/// </summary>
	internal class HourlySalesItem
	{
		private string	_periodStartTime;			// hsa_PeriodStartTime - beginning of day part.
		
		/// <summary>
		/// Product group: written under ServiceType.Product; the header count is _transacCount, and
		/// _transacCountAll is read but not written by either method.
		/// </summary>
		private int	_productSales;				// hsa_ProductSales
		private int	_productSalesTax;			// hsa_ProductSalesTax
		private int _transacCount;				// hsa_TransacCount
		private int _transacCountAll;			// hsa_TransacCountAll

		/// <summary>
		/// Drive-thru group: written under ServiceType.DriveThru, the same way as the product
		/// group.
		/// </summary>
		private int _dt_productSales;			// hsa_DT_ProductSales
		private int _dt_productSalesTax;		// hsa_DT_ProductSalesTax
		private int _dt_transactionCount;		// hsa_DT_TransactionCount
		private int _dt_transactionCountAll;	// hsa_DT_TransactionCountAll

		/// <summary>
		/// Labor pair: written as a single TimeAttendance Total row, with hours in the amount
		/// position and pay in the next.
		/// </summary>
		private int _crewHoursWorked;			// hsa_CrewHoursWorked
		private int _crewGrossPay;				// hsa_CrewGrossPay

		/// <summary>
		/// Non-product group: written under ServiceType.NonProduct, with _nonProductTC as its
		/// transaction count.
		/// </summary>
		private int _nonProductSales;			// hsa_NonProductSales
		private int _nonProductSalesTax;		// hsa_NonProductSalesTax
		private int _nonProductTC;				// hsa_NonProductTC

		public string PeriodStartTime { get { return _periodStartTime; } }	// beginning time of day part

		/// <summary>
		/// Property to find out if the hour had any sales or indicates a zero amount
		/// </summary>
		public bool HasSales
		{
			get
			{
				// Only the three sales amounts are checked, so an hour with nonzero tax,
				// transaction counts or labor but zero sales still reports false.
				return (_productSales != 0) || (_nonProductSales != 0) || (_dt_productSales != 0);
			}
		}
		// Sample XML
		//<DaypartName>
		//  <hsa_PeriodStartTime>1130</hsa_PeriodStartTime>
		//  <hsa_ProductSales>176407</hsa_ProductSales>
		//  <hsa_ProductSalesTax>0</hsa_ProductSalesTax>
		//  <hsa_TransacCount>56</hsa_TransacCount>
		//  <hsa_TransacCountAll>59</hsa_TransacCountAll>
		//</DaypartName>

		/// <summary>
		/// Constructor for the class - parse the hourly sales data from the XML Node (linq is not available)
		/// </summary>
		/// <param name="hourlySalesNode"></param>
		public HourlySalesItem(XmlNode hourlySalesNode)
		{
			// Each element is read separately by name, so the element order in the node does not
			// matter.
			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_PeriodStartTime", ref _periodStartTime);

			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_ProductSales", ref _productSales);
			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_ProductSalesTax", ref _productSalesTax);
			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_TransacCount", ref _transacCount);
			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_TransacCountAll", ref _transacCountAll);
			
			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_DT_ProductSales", ref _dt_productSales);
			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_DT_ProductSalesTax", ref _dt_productSalesTax);
			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_DT_TransactionCount", ref _dt_transactionCount);
			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_DT_TransactionCountAll", ref _dt_transactionCountAll);
			
			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_CrewHoursWorked", ref _crewHoursWorked);
			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_CrewGrossPay", ref _crewGrossPay);

			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_NonProductSales", ref _nonProductSales);
			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_NonProductSalesTax", ref _nonProductSalesTax);
			XmlAccess.GetNodeValue(hourlySalesNode, "hsa_NonProductTC", ref _nonProductTC);

			// Start times are normalised to four digits, for example "930" becomes "0930", while
			// "1130" stays unchanged.
			_periodStartTime = _periodStartTime.PadLeft(4, '0');
		}

		/// <summary>
		/// Adds this day part's sales report data
		/// </summary>
		/// <param name="registerId">Register Number</param>
		/// <param name="pollDate">Report's Poll Date</param>
		/// <param name="businessDate">Business Date</param>
		/// <param name="reportType">WWS_HourlySales</param>

		public bool AddItem(int registerId, DateTime pollDate, string businessDate, NewPOSReport reportType, int netSalesCashReportStyle, string menuPriceBasis)
		{
			bool NewRecSet = false;

			// When this is true, each header amount includes tax, for example sales 176407 plus
			// tax 500 gives 176907. Otherwise only the sales amount is used, and tax always goes
			// to its own financial row.
			bool netOrCash = PosDBSettings.CheckNetSales(netSalesCashReportStyle, menuPriceBasis);

			#region Product Sales
			// A group is skipped only when its sales, tax and count are all zero, so a group with
			// only a count still gets rows.
			if (_productSales != 0 || _productSalesTax != 0 || _transacCount != 0)
			{
				// The id depends on the report type and the service type, so each group passes or
				// fails the uniqueness check separately.
				long txnId = NewReports.CreateTransactionId(reportType, ServiceType.Product);
				// A group already stored for this register and poll date is skipped, so re-running
				// the same report adds no duplicate sales rows.
				if (NewPOS.CheckUnique(registerId, pollDate, txnId))
				{
					// write header record
					NewPOS.AddRowDB(RecordType.Header, String.Empty, registerId, 0, pollDate, _transacCount, NewReports.ConvertAmount((netOrCash ? (_productSales + _productSalesTax) : _productSales), 1), 0, _transacCount, businessDate, txnId, ServiceType.Product);

					// write sales/tax financial record
					NewPOS.AddRowDB(RecordType.Financial, RecordSubType.Tax, registerId, 0, pollDate, 0, NewReports.ConvertAmount(_productSalesTax, 1), 0, 0, "PRODUCT SALES", txnId);

					// Set only when a group actually writes, so the return value reports whether
					// any new sales rows were added.
					NewRecSet = true;
				}
			}
			#endregion

			#region Non-Product Sales
			if (_nonProductSales != 0 || _nonProductSalesTax != 0 || _nonProductTC != 0)
			{
				long txnId = NewReports.CreateTransactionId(reportType, ServiceType.NonProduct);
				if (NewPOS.CheckUnique(registerId, pollDate, txnId))
				{
					// write header record
					NewPOS.AddRowDB(RecordType.Header, String.Empty, registerId, 0, pollDate, _nonProductTC, NewReports.ConvertAmount((netOrCash ? (_nonProductSales + _nonProductSalesTax) : _nonProductSales), 1), 0, _nonProductTC, businessDate, txnId, ServiceType.NonProduct);

					// write sales/tax financial record
					NewPOS.AddRowDB(RecordType.Financial, RecordSubType.Tax, registerId, 0, pollDate, 0, NewReports.ConvertAmount(_nonProductSalesTax, 1), 0, 0, "NON PRODUCT SALES", txnId);

					NewRecSet = true;
				}
			}
			#endregion

			#region Driver-Thru Sales
			if (_dt_productSales != 0 || _dt_productSalesTax != 0 || _dt_transactionCount != 0)
			{
				long txnId = NewReports.CreateTransactionId(reportType, ServiceType.DriveThru);
				if (NewPOS.CheckUnique(registerId, pollDate, txnId))
				{
					// write header record
					NewPOS.AddRowDB(RecordType.Header, String.Empty, registerId, 0, pollDate, _dt_transactionCount, NewReports.ConvertAmount((netOrCash ? (_dt_productSales + _dt_productSalesTax) : _dt_productSales), 1), 0, _dt_transactionCount, businessDate, txnId, ServiceType.DriveThru);

					// write sales/tax financial record
					NewPOS.AddRowDB(RecordType.Financial, RecordSubType.Tax, registerId, 0, pollDate, 0, NewReports.ConvertAmount(_dt_productSalesTax, 1), 0, 0, "DTHRU PRODUCT SALES", txnId);

					NewRecSet = true;
				}
			}
			#endregion

			#region Labor - hours and total gross pay
			// This row is written whenever hours or pay is nonzero, with transaction id 0L and no
			// uniqueness check, and it never changes the return value.
			if (_crewHoursWorked != 0 || _crewGrossPay != 0)
			{
				NewPOS.AddRowDB(RecordType.TimeAttendance, TimeAttendanceSubType.Total, registerId, 0, pollDate, 0, _crewHoursWorked, _crewGrossPay, 0, businessDate, 0L);
			}
			#endregion
			
			// False means every sales group was either all zero or already stored. Labor rows
			// alone never make this true.
			return NewRecSet;
		}

		/// <summary>
		/// Add a summary record for bi-hourly and closes
		/// </summary>
		/// <param name="type"></param>
		/// <param name="reportTime"></param>
		/// <param name="registerId"></param>
		/// <param name="pollDate"></param>
		/// <param name="reportType"></param>
		public bool AddSummaryItem(SummaryType type, DateTime reportTime, int registerId, DateTime pollDate, NewPOSReport reportType, DateTime businessDay, int netSalesCashReportStyle, string menuPriceBasis)
		{
			// Mirrors AddItem, but writes to the summary store, where uniqueness also depends on
			// the summary type and report time.
			bool NewRecSet = false;
			
			bool netOrCash = PosDBSettings.CheckNetSales(netSalesCashReportStyle, menuPriceBasis);

			#region Product Sales
			if (_productSales != 0 || _productSalesTax != 0 || _transacCount != 0)
			{
				long txnId = NewReports.CreateTransactionId(reportType, ServiceType.Product);
				// A record counts as a duplicate only when the summary type, register, poll date,
				// report time and transaction id all match. So the same hour can be summarised
				// again under a different report time.
				if (NewPOS.CheckUniqueSummary(type, registerId, pollDate, reportTime, txnId))
				{
					// write header record
					NewPOS.AddSummaryDB(SummaryRecordType.Summary, type.ToString(), reportTime, registerId, 0, pollDate, _transacCount, NewReports.ConvertAmount((netOrCash ? (_productSales + _productSalesTax) : _productSales), 1), NewReports.ConvertAmount(_productSalesTax, 1), _transacCount, String.Empty, txnId, businessDay, ServiceType.Product);

					// write sales/tax financial record
					NewPOS.AddSummaryDB(SummaryRecordType.Control, RecordSubType.Tax, reportTime, registerId, 0, pollDate, 0, NewReports.ConvertAmount(_productSalesTax, 1), 0, 0, "PRODUCT SALES", txnId, businessDay);

					NewRecSet = true;
				}
			}
			#endregion

			#region Non-Product Sales
			if (_nonProductSales != 0 || _nonProductSalesTax != 0 || _nonProductTC != 0)
			{
				long txnId = NewReports.CreateTransactionId(reportType, ServiceType.NonProduct);
				if (NewPOS.CheckUniqueSummary(type, registerId, pollDate, reportTime, txnId))
				{
					// write header record
					NewPOS.AddSummaryDB(SummaryRecordType.Summary, type.ToString(), reportTime, registerId, 0, pollDate, _nonProductTC, NewReports.ConvertAmount((netOrCash ? (_nonProductSales + _nonProductSalesTax) : _nonProductSales), 1), NewReports.ConvertAmount(_nonProductSalesTax, 1), _nonProductTC, String.Empty, txnId, businessDay, ServiceType.NonProduct);

					// write sales/tax financial record
					NewPOS.AddSummaryDB(SummaryRecordType.Control, RecordSubType.Tax, reportTime, registerId, 0, pollDate, 0, NewReports.ConvertAmount(_nonProductSalesTax, 1), 0, 0, "NON PRODUCT SALES", txnId, businessDay);

					NewRecSet = true;
				}
			}
			#endregion

			#region Driver-Thru Sales
			if (_dt_productSales != 0 || _dt_productSalesTax != 0 || _dt_transactionCount != 0)
			{
				long txnId = NewReports.CreateTransactionId(reportType, ServiceType.DriveThru);
				if (NewPOS.CheckUniqueSummary(type, registerId, pollDate, reportTime, txnId))
				{
					// write header record
					NewPOS.AddSummaryDB(SummaryRecordType.Summary, type.ToString(), reportTime, registerId, 0, pollDate, _dt_transactionCount, NewReports.ConvertAmount((netOrCash ? (_dt_productSales + _dt_productSalesTax) : _dt_productSales), 1), NewReports.ConvertAmount(_dt_productSalesTax, 1), _dt_transactionCount, String.Empty, txnId, businessDay, ServiceType.DriveThru);

					// write sales/tax financial record
					NewPOS.AddSummaryDB(SummaryRecordType.Control, RecordSubType.Tax, reportTime, registerId, 0, pollDate, 0, NewReports.ConvertAmount(_dt_productSalesTax, 1), 0, 0, "DTHRU PRODUCT SALES", txnId, businessDay);

					NewRecSet = true;
				}
			}
			#endregion

			#region Labor - hours and total gross pay
			if (_crewHoursWorked != 0 || _crewGrossPay != 0)
			{
				// Labor still goes to the detail rows through AddRowDB, with the business day
				// formatted as an eight-digit year-month-day string to match the string form
				// AddItem receives.
				NewPOS.AddRowDB(RecordType.TimeAttendance, TimeAttendanceSubType.Total, registerId, 0, pollDate, 0, _crewHoursWorked, _crewGrossPay, 0, businessDay.ToString("yyyyMMdd"), 0L);
			}
			#endregion

			// As in AddItem, only the three sales groups affect this result.
			return NewRecSet;
		}
	}
	#endregion
}
