/*
 * Imports point-of-sale XML files into the sales table, with the overridden properties supplying
 * polling settings to the base class. ProcessXmlSpecific picks a business object by the root
 * element and TypeOrder, converts it to sales records and passes them through Insert. When cashier
 * name correction is enabled, Insert first aligns the clerk name with a lazily built cache that
 * lives as long as this instance, and it appends a control record whenever it changes the name. A
 * failed insert throws, while unmatched file types insert nothing.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common;
using Brinofen.POS.Common.Base;

namespace Brinofen.POS.IXVIRO
{
    public class IXVIRO : XmlPosCommonBase
    {
        /// <summary>
        /// Values start at 1. The name of CashierClose is also sent as text when the cashier list
        /// for the cache is fetched.
        /// </summary>
        public enum UniqueEventType
        {
            CashierOpen = 1,
            CashierClose,
            DrawerSkim,
            TimePunch
        }

        /// <summary>
        /// Uses the same numbering as the first three members of UniqueEventType.
        /// </summary>
        public enum RegisterEventType
        {
            CashierOpen = 1,
            CashierClose,
            DrawerSkim
        }

        private readonly ILogger _logger;
        private ClerkInfoCache _clerkInfoCache;

        /// <summary>
        /// Built on first use only. The cashier information is fetched once and is not fetched
        /// again for the life of this instance.
        /// </summary>
        private ClerkInfoCache ClerkCache
        {
            get
            {
                if (_clerkInfoCache == null)
                {
                    var clerkInfoList = Services.LiveLink.SalesMainService.GetCurrentCashierInformation(UniqueEventType.CashierClose.ToString());
                    _clerkInfoCache = new ClerkInfoCache(clerkInfoList);
                    _clerkInfoCache.RegenerateCache();
                }

                return _clerkInfoCache;
            }
        }

        public IXVIRO()
        {
            _logger = new Logger();
        }

        public override string PosName
        {
            get
            {
                return "IXVIRO";
            }
        }

        public override bool GatewayEnabled
        {
            get
            {
                return IXVIROConfiguration.IXVIROGatewayEnabled;
            }
        }

        public override int PollInterval
        {
            get
            {
                return IXVIROConfiguration.IXVIROPollInterval;
            }
        }

        public override bool CompressArchive
        {
            get
            {
                return false;
            }
        }

        public override int MillisecondsDelayProcessBetweenFiles
        {
            get
            {
                return 5;
            }
        }

        public override string XmlFileMask
        {
            get
            {
                return "*.xml";
            }
        }

        public override string XmlFilePath
        {
            get
            {
                return IXVIROConfiguration.IXVIROSourceDirectory;
            }
        }

        public override int XmlNoOfFilesPerProcess
        {
            get
            {
                return IXVIROConfiguration.IXVIRONumberOfFilePerProcess;
            }
        }

        protected override bool EnableAlertMessage => false;
        
        public override int ProcessXmlSpecific(int entityId, string fileName)
        {
            // Only Order files set a result of 1; every other type returns 0.
            var result = 0;
            var doc = new XmlDocument();
            doc.Load(fileName);
            var fileType = GetFileType(doc);

            BusinessObjects.Interface.ISalesMainConvertible toImport = null;

            // True only for a register event that closes a cashier. It reaches the cache as the
            // close flag, so that cache entry is dropped after use.
            var useCashierName = false;

            switch (fileType)
            {
                case FileType.Order:
                    toImport = new BusinessObjects.Order(entityId, doc, _logger);
                    result = 1;
                    break;
                case FileType.Waste:
                    toImport = new BusinessObjects.Waste(entityId, doc, _logger);
                    break;
                case FileType.Refund:
                    toImport = new BusinessObjects.Refund(doc, _logger);
                    break;
                case FileType.TimePunch:
                    toImport = new BusinessObjects.TimePunch(entityId, doc, _logger);
                    break;
                case FileType.RegisterEvent:
                    var registerEvent = new BusinessObjects.RegisterEvent(entityId, doc, _logger);
                    toImport = registerEvent;
                    useCashierName = registerEvent.EventType == UniqueEventType.CashierClose;
                    break;
            }

            // Void files, and any type without a case, leave toImport null, so nothing is inserted
            // and no error is raised.
            if (toImport != null && !Insert(toImport, useCashierName))
                throw new RENVATEC.Utilities.MxDataException("Insert to tbSalesMain failed");

            return result;
        }

        public enum FileType
        {
            Order,
            Waste,
            Refund,
            Void,
            TimePunch,
            RegisterEvent
        }

        /// <summary>
        /// Throws when the root element or the TypeOrder value is not recognised. If an IXVIRODataPush
        /// file has no TypeOrder node, dereferencing it throws instead.
        /// </summary>
        private FileType GetFileType(XmlDocument doc)
        {
            var docType = doc.DocumentElement.Name;
            switch (docType)
            {
                case "IXVIRODataPush":
                    // InnerXml is compared exactly, so a value with different case or surrounding
                    // whitespace falls through to the exception.
                    var typeOrder = doc.SelectSingleNode("/IXVIRODataPush/TypeOrder").InnerXml;
                    switch (typeOrder)
                    {
                        case "Order":
                            return FileType.Order;
                        case "Waste":
                            return FileType.Waste;
                        case "Refund":
                            return FileType.Refund;
                        case "Void":
                            return FileType.Void;
                    }
                    break;
                case "EmployeeTimePunch":
                    return FileType.TimePunch;
                case "RegisterEvent":
                    return FileType.RegisterEvent;
            }

            throw new Exception("The XML recieved does not fit any of the expected data types.");
        }

        private bool AutoCashierNameCorrectionEnabled => IXVIROConfiguration.IXVIROAutoCashierNameCorrectionEnabled;

        /// <summary>
        /// The clone copies the header's fields, including the clerk name as already rewritten.
        /// PLUCode holds the name passed in, which the caller sets to the name the file arrived
        /// with.
        /// </summary>
        private Sales CreateControlInfoRecordFromHeader(Sales header, string newName)
        {
            var subRecord = header.Clone();
            subRecord.RecordType = "C";
            subRecord.RecordSubType = "CashierNameChanged";
            subRecord.SubTypeDescription = "CashierNameChanged";
            subRecord.PLUCode = newName;
            subRecord.PollCount = 1;

            return subRecord;
        }

        private bool Insert(BusinessObjects.Interface.ISalesMainConvertible sales, bool isCashierClose)
        {
            List<Sales> saleRecords = sales.ToSalesMain();
            // Names are corrected before the insert, so the service receives the rewritten records
            // and any control record in one list.
            TryChangeClerkName(saleRecords, isCashierClose);
            var res = Services.LiveLink.SalesMainService.Insert(saleRecords, sales.CheckExistTransactionBeforeInsert);
            // Lets the Windows Forms message loop process pending messages after each insert.
            Application.DoEvents();
            return res;
        }

        private void TryChangeClerkName(List<Sales> saleRecords, bool isCashierClose)
        {
            // With correction disabled, or with no records, the list is inserted unchanged.
            if (AutoCashierNameCorrectionEnabled)
                if (saleRecords.Any())
                {
                    // Only the first record is looked up, and its name decides the change for
                    // every record.
                    var header = saleRecords[0];
                    var currentName = header.ClerkName;
                    var nameFromCache = ClerkCache.GetCachedClerkNameOrAddNew(header.ClerkID, header.BusinessDay, isCashierClose, header.ClerkName);
                    // An empty result means the file had no name and none was cached, so nothing
                    // is rewritten.
                    if (string.IsNullOrEmpty(nameFromCache))
                        return;
                    // Equals is ordinal and case-sensitive. For example, cached "x" against file
                    // "X" rewrites every record to "x" and appends one control record holding "X".
                    if (!nameFromCache.Equals(currentName))
                    {
                        saleRecords.ForEach(x => x.ClerkName = nameFromCache);

                        Sales controlInfoRecord = CreateControlInfoRecordFromHeader(header, currentName);
                        saleRecords.Add(controlInfoRecord);
                    }
                }
        }
    }
}
