using System;
using System.Collections.Generic;
using System.Xml;
using RENVATEC.Utilities;
using Brinofen.NewPOS.Utilities;

namespace Brinofen.NewPOS.ReportClasses
{
    /// <summary>
    /// Report handler for the hourly sales file; it writes only summary and service rows, one set
    /// for each hourly period.
    /// </summary>
    class NewHourlySales : INewReport, IDisposable
    {
        private List<NewHourlySalesItem> _items;                    //stores all the report records
        private DateTime _reportDate;                               //date POS report was generated
        private DateTime _reportTime;								//timestamp of when the POS report was generated
        private int _registerId;                                    //POS Register ID from report
        private string _filename;                                   //input filename of this report
        private string _fileHash;                                   //input filename MD5 hash

        //A specific report class should contain these definitions
        private const NewPOSReport _reportType = NewPOSReport.WWS_NewHourlySales;   //POS report type processed
        /// <summary>
        /// Declared for the report contract but not read in this class.
        /// </summary>
        private const POSState _processPosState = POSState.POSClosed;               //only applies when POS state is in this state
        private int _posState;                                                      //POS state of the POS when the report was generated
        private string _businessDate = string.Empty;                                //business day of POS report was generated
        private SummaryType _summaryType;                                           //Type of summary

        //Specific XML identifiers that are unique for the report type
        private const string _xmlSearchNewHourlySales = "newhourlysales";
        private const string _xmlSearchNewHourlySalesRecord = "newhourlysales/hsa_Record";

        //required accessors that are to be implemented for a INewReport class
        DateTime INewReport.ReportDate { get { return _reportDate; } }      //date POS report was generated
        int INewReport.RegisterId { get { return _registerId; } }           //POS Register ID from report
        string INewReport.Filename { get { return _filename; } }            //input filename of this report
        string INewReport.FileHash { get { return _fileHash; } }            //input filename MD5 hash
        NewPOSReport INewReport.ReportType { get { return _reportType; } }  //POS report type processed
        int INewReport.ReportItemCount
        {
            get
            {
                if (_items == null)
                    return 0;
                return _items.Count;
            }
        }

        public NewHourlySales(string fileName)
        {
            _filename = fileName;
            _fileHash = MD5Hash.CreateHash(_filename);
        }

        public void Dispose()
        {
            if (_items == null) return;

            _items.Clear();
            _items = null;
        }

        /// Parse all elements of the POS Hourly Sales report
        bool INewReport.ParseReport()
        {
            //Load the specific report from the incoming file
            string fileContents = NewPOS.ReadFile(_filename);

            // Items are created only after the file has been read, so a failed read leaves the
            // item count at zero.
            if (fileContents == string.Empty)
            {
                LogEvent.LogError("Error parsing report file:[{0}] of report type:[{1}]", _filename, NewPOSReport.WWS_NewHourlySales.ToString());
                return false;
            }

            _items = new List<NewHourlySalesItem>();

            //Load the file contents into an XML document class
            XmlDocument xmlReport = new XmlDocument();
            // Prevents external entity and DTD resolution while loading.
            xmlReport.XmlResolver = null;
            xmlReport.LoadXml(fileContents);

            //Collect the POS report meta-data
            if (XmlAccess.GetReportHeader(xmlReport, _xmlSearchNewHourlySales, ref _registerId, ref _posState, ref _businessDate, ref _reportDate, ref _reportTime) == null)
            {
                LogEvent.LogError("No header details in the XML report:[{0}] in file:[{1}]", NewPOSReport.WWS_NewHourlySales.ToString(), _filename);
                return false;
            }

            //when we process on POS closing, the data is treated as a "Close" record
            //every other event is treated as an "Update" record
            if (_posState == (int)POSState.POSClosed)
                _summaryType = SummaryType.Close;
            else
                _summaryType = SummaryType.Update;


            //now collect the report data elements
            //Get a count of records
            XmlNodeList reportRecords = xmlReport.SelectNodes(_xmlSearchNewHourlySalesRecord);

            // Always true; an empty report parses successfully with no periods.
            if (reportRecords.Count >= 0)   //report can be empty (Count = 0)
            {
                //loop as necessary
                foreach (XmlNode record in reportRecords)
                {
                    //record an item record
                    _items.Add(new NewHourlySalesItem(record));
                }
            }
            return true;
        }

        //always return true for this report
        bool INewReport.AddReport() { return true; }

        bool INewReport.AddSummaryReport()
        {
            // Becomes true only if some period writes service rows; EndTransaction is given this
            // value.
            bool retVal = false;                    //store return value here
            bool opSucc = true;

            try
            {
                //set the db connection as a conditional open
                NewPOS.OpenConnection();

                //begin transaction handling - will check for NewPOS.IsTransaction for supported database types
                NewPOS.BeginTransaction();


                // The whole report shares one transaction, so an exception in one period ends
                // everything with false.
                foreach (NewHourlySalesItem item in _items)
                {
                    //store the time this record was generated by the POS
                    //This is what reports are keyed on for uniqueness
                    DateTime reportTime = DateTime.ParseExact(_businessDate + item.PeriodStartTime, "yyyyMMddHHmm", null);

                    // The period's own timestamp is passed as the poll date, which makes each hour
                    // unique.
                    if (item.AddSummaryItem(_summaryType, _reportTime, _registerId, reportTime, _reportType, _reportDate))
                        retVal = true;
                }

            } 
            catch (Exception ex)
            {
                LogEvent.LogException(ex, "Exception occurred adding NewPOS data from report type:[{0}] for business date:[{1}]", _reportType.ToString(), _businessDate);

                retVal = false;
                opSucc = false;
            }
            finally
            {
                NewPOS.EndTransaction(retVal);
                NewPOS.CloseConnection();
            }

            return opSucc;
        }
    }
}
