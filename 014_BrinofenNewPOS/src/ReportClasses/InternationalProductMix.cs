using System;
using System.Collections.Generic;
using System.Xml;
using RENVATEC.Utilities;
using Brinofen.NewPOS.Configuration;
using Brinofen.NewPOS.Utilities;

namespace Brinofen.NewPOS.ReportClasses
{
    /// <summary>
    /// Report handler for the international product mix file; parse it once, then write item rows
    /// for each of the three service types.
    /// </summary>
    class InternationalProductMix : INewReport, IDisposable
    {
        /// <summary>
        /// Keyed by menu item code, so two MixItem records with the same code make ParseReport
        /// throw on Add.
        /// </summary>
        private Dictionary<int, InternationalProductMixItem> _items; //stores all the report records
        private DateTime _reportTime;                                //timestamp of when the POS report was generated
        private int _registerId;                                     //POS Register ID from report
        private string _filename;                                    //input filename of this report
        private string _fileHash;                                    //input filename MD5 hash

        //A specific report class should contain these definitions
        private const NewPOSReport _reportType = NewPOSReport.WWS_InternationalProductMix;   //POS report type processed
        /// <summary>
        /// Declared for the report contract but not read here; AddReport compares against
        /// POSState.POSClosed directly.
        /// </summary>
        private const POSState _processPosState = POSState.POSClosed;                       //only applies when POS state is in this state
        private int _posState;                                                              //POS state of the POS when the report was generated
        private DateTime _reportDate = DateTime.MinValue;                                   //date POS report was generated
        private string _businessDate = string.Empty;                                         //business day of POS report was generated
        private SummaryType _summaryType;                                                   //Type of summary

        //Specific XML identifiers that are unique for the report type
        private const string _xmlSearchIntlmixfile = "intlmixfile";
        private const string _xmlSearchMixItem = "intlmixfile/MixItem";


        //required accessors that are to be implemented for a INewReport class
        DateTime INewReport.ReportDate { get { return _reportDate; } }  //date POS report was generated
        int INewReport.RegisterId { get { return _registerId; } }       //POS Register ID from report
        string INewReport.Filename { get { return _filename; } }        //input filename of this report
        string INewReport.FileHash { get { return _fileHash; } }        //input filename MD5 hash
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


        /// <summary>
        /// The hash is taken from the filename string, not from the file contents.
        /// </summary>
        public InternationalProductMix(string fileName)
        {
            _filename = fileName;
            _fileHash = MD5Hash.CreateHash(_filename);
        }

        /// <summary>
        /// Safe to call more than once; after it the item count reads as zero.
        /// </summary>
        public void Dispose()
        {
            if (_items == null) return;
      
            _items.Clear();
            _items = null;
        }

        /// Parse all elements of the POS International Product Mix report
        bool INewReport.ParseReport()
        {
            bool retVal = true;         //stores return value of this function

            //create a new repository for the details of each report item
            _items = new Dictionary<int, InternationalProductMixItem>();

            //Load the specific report from the incoming file
            string fileContents = NewPOS.ReadFile(_filename);
            // An empty read is treated as a failed read and nothing else is parsed.
            if (fileContents == string.Empty)
            {
                LogEvent.LogError("Error parsing report file:[{0}] of report type:[{1}]", _filename, _reportType.ToString());
                return false;
            }

            //Load the file contents into an XML document class
            XmlDocument xmlReport = new XmlDocument();
            // With no resolver the document cannot fetch external DTDs or entities while loading.
            xmlReport.XmlResolver = null;
            // Malformed XML throws here and is not caught inside this method.
            xmlReport.LoadXml(fileContents);

            //Collect the POS report meta-data
            if (XmlAccess.GetReportHeader(xmlReport, _xmlSearchIntlmixfile, ref _registerId, ref _posState, ref _businessDate, ref _reportDate, ref _reportTime) == null)
            {
                LogEvent.LogError("No header details in the XML report:[{0}]", _reportType.ToString());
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
            XmlNodeList reportRecords = xmlReport.SelectNodes(_xmlSearchMixItem);

            // This test is always true, so an empty report still returns true with zero items.
            if (reportRecords.Count >= 0)   //report can be empty (Count = 0)
            {
                //loop as necessary
                foreach (XmlNode record in reportRecords)
                {
                    //record an item record
                    InternationalProductMixItem item = new InternationalProductMixItem(record);

                    //add to the dictionary
                    _items.Add(item.MenuItemCode, item);
                }
            }

            return retVal;
        }

        /// Add POS International Product Mix report to the NewPOS database
        bool INewReport.AddReport()
        {
            bool retVal = true;                 //store return value here

            try
            {
                // Each service type is attempted even when an earlier one fails, so one failure
                // does not stop the rest.
                if (!AddReport(ServiceType.TakeOut))
                {
                    //true failure state occurred
                    retVal = false;
                }

                if (!AddReport(ServiceType.EatIn))
                {
                    //true failure state occurred
                    retVal = false;
                }

                if (!AddReport(ServiceType.DriveThru))
                {
                    //true failure state occurred
                    retVal = false;
                }
            }
            catch (Exception ex)
            {
                LogEvent.LogException(ex, "Exception occurred adding report:[{0}] for date:[{1}].", _reportType.ToString(), _reportDate);

                retVal = false;
            }

            return retVal;
        }

        //adds a POS report to THE NewPOS database
        //Add the service type for this report
        private bool AddReport(ServiceType serviceType)
        {
            // Stays false unless some item writes a row, and EndTransaction receives it, so a
            // header with no item rows is passed false.
            bool retVal = false;                    //store return value here
            // The returned value reports only whether an exception occurred, not whether anything
            // was written.
            bool opSucc = true;

            //only when the POS is closed, the report adds anything at all!
            if (_posState != (int)POSState.POSClosed)
                return true;

            // Returning early from inside try still runs the finally block, so the transaction is
            // always ended and the connection closed.
            try
            {
                //set the db connection as a conditional open
                NewPOS.OpenConnection();

                //begin transaction handling - will check for NewPOS.IsTransaction for supported database types
                NewPOS.BeginTransaction();

                //create the TransactionID for this POS Report
                long transactionId = NewReports.CreateTransactionId(_reportType, serviceType);

                //Check if report already been processed
                if (!NewPOS.CheckUnique(_registerId, _reportDate, transactionId))
                    return true;

                //add the report to the header table, for the POS Number and the time the report was generated by the POS
                NewPOS.AddRowDB(RecordType.Header, string.Empty, _registerId, 0, _reportDate, decimal.Zero, decimal.Zero, decimal.Zero, 0, _businessDate, transactionId);

                //cycle through all items in the report
                foreach (InternationalProductMixItem item in _items.Values)
                {
                    // Every item is tried; retVal becomes true if any one of them reports a write.
                    if (item.AddItem(_registerId, _reportDate, transactionId, serviceType))
                        retVal = true;
                }

            }
            catch (Exception ex)
            {
                LogEvent.LogException(ex, "Exception occurred adding NewPOS data from report type:[{0}] for service type:[{1}].", _reportType.ToString(), serviceType.ToString());

                retVal = false;
                opSucc = false;
            }
            finally
            {
                // The transaction outcome follows retVal, so a duplicate report or a report
                // without item rows ends with false.
                NewPOS.EndTransaction(retVal);
                NewPOS.CloseConnection();
            }
            return opSucc;
        }

        /// Add POS International Product Mix summary report to the NewPOS database
        bool INewReport.AddSummaryReport()
        {
            bool retVal = true;                     //store return value here

            try
            {
                // As with AddReport, all three service types are attempted regardless of earlier
                // failures.
                if (!AddSummaryReport(ServiceType.TakeOut))
                {
                    //true failure state occurred
                    retVal = false;
                }

                if (!AddSummaryReport(ServiceType.EatIn))
                {
                    //true failure state occurred
                    retVal = false;
                }

                if (!AddSummaryReport(ServiceType.DriveThru))
                {
                    //true failure state occurred
                    retVal = false;
                }
            }
            catch (Exception ex)
            {
                LogEvent.LogException(ex, "Exception occurred adding report:[{0}] for date:[{1}].", _reportType.ToString(), _reportDate);

                retVal = false;
            }

            return retVal;
        }

        //adds the summary POS report to THE NewPOS database
        //Add the service type for this report
        private bool AddSummaryReport(ServiceType serviceType)
        {
            // Becomes true only if an item writes a summary row; this value decides how the
            // transaction ends.
            bool retVal = false;                    //store return value here
            bool opSucc = true;

            try
            {
                //set the db connection as a conditional open
                NewPOS.OpenConnection();

                //begin transaction handling - will check for NewPOS.IsTransaction for supported database types
                NewPOS.BeginTransaction();

                //create the TransactionID for this POS Report
                long transactionId = NewReports.CreateTransactionId(_reportType, serviceType);

                //Check if report already been processed
                if (!NewPOS.CheckUniqueSummary(_summaryType, _registerId, _reportDate, _reportTime, transactionId))
                    return true;

                //add the report to the header table, for the POS Number and the time the report was generated by the POS
                NewPOS.AddSummaryDB(SummaryRecordType.Summary, _summaryType.ToString(), _reportTime, _registerId, 0, _reportDate, decimal.Zero, decimal.Zero, decimal.Zero, 0, _businessDate, transactionId, _reportDate);

                //cycle through all items in the report
                foreach (InternationalProductMixItem item in _items.Values)
                {
                    // The report date is passed for both the poll date and the business-day
                    // argument.
                    if (item.AddSummaryItem(_reportTime, _registerId, _reportDate, transactionId, _reportDate, serviceType))
                        retVal = true;
                }

            }
            catch (Exception ex)
            {
                LogEvent.LogException(ex, "Exception occurred adding NewPOS data from report type:[{0}] for service type:[{1}].", _reportType.ToString(), serviceType.ToString());

                retVal = false;
                opSucc = false;
            }
            finally
            {
                // Runs on the duplicate early return as well, ending the transaction with retVal
                // still false.
                NewPOS.EndTransaction(retVal);
                NewPOS.CloseConnection();
            }

            return opSucc;
        }
    }
}
