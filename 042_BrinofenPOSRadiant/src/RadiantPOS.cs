using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;


using System.IO;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common;
using Brinofen.Services.LiveLink;

namespace Brinofen.POS.Radiant
{
    [Serializable()]
    [GeneratedCode("xsd", "2.0.50727.3038")]
    [DebuggerStepThrough()]
    [DesignerCategory("code")]
    [XmlType(AnonymousType = true)]
    public class TransactionExportTransactionTranCredit
    {
        private DateTime business_dateField;

        private long tran_sequence_numberField;

        private int item_numberField;

        private string card_typeField;

        private string card_descriptionField;

        private string card_numberField;

        private sbyte exp_date_monthField;

        private sbyte exp_date_yearField;

        private string customer_nameField;

        private decimal tip_amountField;

        private decimal submitted_amountField;

        private decimal approved_amountField;

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public DateTime business_date
        {
            get
            {
                return this.business_dateField;
            }
            set
            {
                this.business_dateField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public long tran_sequence_number
        {
            get
            {
                return this.tran_sequence_numberField;
            }
            set
            {
                this.tran_sequence_numberField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public int item_number
        {
            get
            {
                return this.item_numberField;
            }
            set
            {
                this.item_numberField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string card_type
        {
            get
            {
                return this.card_typeField;
            }
            set
            {
                this.card_typeField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string card_description
        {
            get
            {
                return this.card_descriptionField;
            }
            set
            {
                this.card_descriptionField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string card_number
        {
            get
            {
                return this.card_numberField;
            }
            set
            {
                this.card_numberField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public sbyte exp_date_month
        {
            get
            {
                return this.exp_date_monthField;
            }
            set
            {
                this.exp_date_monthField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public sbyte exp_date_year
        {
            get
            {
                return this.exp_date_yearField;
            }
            set
            {
                this.exp_date_yearField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string customer_name
        {
            get
            {
                return this.customer_nameField;
            }
            set
            {
                this.customer_nameField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal tip_amount
        {
            get
            {
                return this.tip_amountField;
            }
            set
            {
                this.tip_amountField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal submitted_amount
        {
            get
            {
                return this.submitted_amountField;
            }
            set
            {
                this.submitted_amountField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal approved_amount
        {
            get
            {
                return this.approved_amountField;
            }
            set
            {
                this.approved_amountField = value;
            }
        }
    }

    [Serializable()]
    [GeneratedCode("xsd", "2.0.50727.3038")]
    [DebuggerStepThrough()]
    [DesignerCategory("code")]
    [XmlType(AnonymousType = true)]
    public class TransactionExportTransactionItemDiscount
    {
        private DateTime business_dateField;

        private string tran_sequence_numberField;

        private int item_numberField;

        private int discount_item_numberField;

        private decimal amount_appliedField;

        private bool auto_combo_discountField;

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public DateTime business_date
        {
            get
            {
                return this.business_dateField;
            }
            set
            {
                this.business_dateField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified, DataType = "integer")]
        public string tran_sequence_number
        {
            get
            {
                return this.tran_sequence_numberField;
            }
            set
            {
                this.tran_sequence_numberField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public int item_number
        {
            get
            {
                return this.item_numberField;
            }
            set
            {
                this.item_numberField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public int discount_item_number
        {
            get
            {
                return this.discount_item_numberField;
            }
            set
            {
                this.discount_item_numberField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal amount_applied
        {
            get
            {
                return this.amount_appliedField;
            }
            set
            {
                this.amount_appliedField = value;
            }
        }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public bool auto_combo_discount
        {
            get
            {
                return this.auto_combo_discountField;
            }
            set
            {
                this.auto_combo_discountField = value;
            }
        }
    }
    
    public class RadiantPOS
    {
        public RadiantPOS()
        {
        }

        public void ProcessExportXMLFiles()
        {
            if (ProcessLiteSumExportXMLFiles(false) &&
                ProcessLiteSumExportXMLFiles(true) &&
                ProcessSOSExportXMLFiles() &&
                ProcessTranExportXMLFiles(false) &&
                ProcessTranExportXMLFiles(true) &&
                ProcessExportChecksumExportXMLFiles(false) &&
                ProcessExportChecksumExportXMLFiles(true) &&
                ProcessDeferredOrderExportXMLFiles())
            {
                // Delete archived XML Files only when there is nothing to process
                XMLFilesService.DeleteArchivedXmlFiles(System.IO.Path.Combine(RadiantConfiguration.RadiantXMLFilePath, "Archive"), RadiantConfiguration.RadiantArchiveDaysBeforeObsolete);
                XMLFilesService.DeleteArchivedXmlFiles(System.IO.Path.Combine(RadiantConfiguration.RadiantXMLFilePath, "Error"), RadiantConfiguration.RadiantErrorDaysBeforeObsolete);

                XMLFilesService.DeleteArchivedXmlFiles(System.IO.Path.Combine(RadiantConfiguration.RadiantSOSXMLFilePath, "Archive"), RadiantConfiguration.RadiantArchiveDaysBeforeObsolete);
                XMLFilesService.DeleteArchivedXmlFiles(System.IO.Path.Combine(RadiantConfiguration.RadiantSOSXMLFilePath, "Error"), RadiantConfiguration.RadiantErrorDaysBeforeObsolete);

                XMLFilesService.DeleteArchivedXmlFiles(System.IO.Path.Combine(RadiantConfiguration.RadiantLiteSumXMLFilePath, "Archive"),RadiantConfiguration.RadiantArchiveDaysBeforeObsolete);
                XMLFilesService.DeleteArchivedXmlFiles(System.IO.Path.Combine(RadiantConfiguration.RadiantLiteSumXMLFilePath, "Error"), RadiantConfiguration.RadiantErrorDaysBeforeObsolete);
            }
        }

        private bool ProcessDeferredOrderExportXMLFiles()
        {
            FileInfo[] filesList = XMLFilesService.GetXmlFileList(RadiantConfiguration.RadiantDefOrderXMLFilePath, RadiantConfiguration.RadiantDefOrderExportXMLFileMask);

            if ((filesList == null) || (filesList.Length == 0))
            {
                return true;
            }

            for (int i = 0; i < filesList.Length; i++)
            {
                if (!this.IsFileLocked(filesList[i].FullName))
                {
                    DeferredOrderXML deferredOrderXMLFile = new DeferredOrderXML(filesList[i].FullName);
                    if (deferredOrderXMLFile.ProcessExport())
                    {
                        XMLFilesService.ArchiveXmlFile(filesList[i], System.IO.Path.Combine(RadiantConfiguration.RadiantDefOrderXMLFilePath, "Archive"), RadiantConfiguration.RadiantCompressArchiveTLD);
                    }
                    else
                    {
                        XMLFilesService.ArchiveXmlFile(filesList[i], System.IO.Path.Combine(RadiantConfiguration.RadiantDefOrderXMLFilePath, "Error"));
                    }

                    System.Threading.Thread.Sleep(RadiantConfiguration.RadiantFileProcessDelay);
                }
            }

            return true;
        }

        private bool ProcessTranExportXMLFiles(bool resend)
        {
            FileInfo[] filesList = XMLFilesService.GetXmlFileList(RadiantConfiguration.RadiantXMLFilePath, (resend) ? RadiantConfiguration.RadiantTLDExportResendXMLFileMask : RadiantConfiguration.RadiantTLDExportXMLFileMask);

            if ((filesList == null) || (filesList.Length == 0))
            {
                return true;
            }

            if (resend)
            {
                for (int i = 0; i < filesList.Length; i++)
                {
                    if (filesList[i].Name.IndexOf("of") != -1)
                    {
                        // clean up file name
                        string filename = filesList[i].Name;
                        int totals = Convert.ToInt16(filename.Substring(filename.LastIndexOf('f') + 1, filename.LastIndexOf('.') - filename.LastIndexOf('f') - 1));

                        List<FileInfo> filesListGroup = new List<FileInfo>();



                        for (int j = 1; j <= totals; j++)
                        {
                            string check = string.Format("{0}\\{1}{2}{3}", filesList[0].DirectoryName, filename.Substring(0, filename.LastIndexOf('_') + 1), j, filename.Substring(filename.LastIndexOf('o')));
                            if (File.Exists(check))
                            {
                                filesListGroup.Add(new FileInfo(check));
                            }
                            else
                            {
                                check = string.Format("{0}\\{1}{2:D4}{3}", filesList[0].DirectoryName, filename.Substring(0, filename.LastIndexOf('_') + 1), j, filename.Substring(filename.LastIndexOf('o')));
                                if (File.Exists(check))
                                {
                                    filesListGroup.Add(new FileInfo(check));
                                }
                            }
                        }

                        filesList = filesListGroup.ToArray();
                        break;
                    }
                }
            }

            int numOfFilesToProcess = filesList.Length;
            bool isAllFilesProcessed = true;
            
            if (numOfFilesToProcess > RadiantConfiguration.RadiantNumberOfFilePerProcess)
            {
                numOfFilesToProcess = RadiantConfiguration.RadiantNumberOfFilePerProcess;
                isAllFilesProcessed = false;
            }

            for (int i = 0; i < numOfFilesToProcess; i++)
            {
                if (!this.IsFileLocked(filesList[i].FullName))
                {
                    TransactionsXML transactionsXMLFile = new TransactionsXML(filesList[i].FullName);
                    if (transactionsXMLFile.ProcessExport(resend))
                    {
                        XMLFilesService.ArchiveXmlFile(filesList[i], System.IO.Path.Combine(RadiantConfiguration.RadiantXMLFilePath, "Archive"), RadiantConfiguration.RadiantCompressArchiveTLD);
                    }
                    else
                    {
                        XMLFilesService.ArchiveXmlFile(filesList[i], System.IO.Path.Combine(RadiantConfiguration.RadiantXMLFilePath, "Error"));
                    }

                    System.Threading.Thread.Sleep(RadiantConfiguration.RadiantFileProcessDelay);
                }
            }

            return isAllFilesProcessed;
        }

        private bool ProcessExportChecksumExportXMLFiles(bool resend)
        {
            FileInfo[] filesList = XMLFilesService.GetXmlFileList(RadiantConfiguration.RadiantXMLFilePath, (resend) ? RadiantConfiguration.RadiantChecksumExportResendXMLFileMask : RadiantConfiguration.RadiantChecksumExportXMLFileMask);

            if ((filesList == null) || (filesList.Length == 0))
            {
                return true;
            }

            int numOfFilesToProcess = filesList.Length;
            bool isAllFilesProcessed = true;

            if (numOfFilesToProcess > RadiantConfiguration.RadiantNumberOfCheckSumFilePerProcess)
            {
                numOfFilesToProcess = RadiantConfiguration.RadiantNumberOfCheckSumFilePerProcess;
                isAllFilesProcessed = false;
            }

            for (int i = 0; i < numOfFilesToProcess; i++)
            {
                if (!this.IsFileLocked(filesList[i].FullName))
                {
                    ChecksumXML checksumXMLFile = new ChecksumXML(filesList[i].FullName);
                    if (checksumXMLFile.ProcessChecksum())
                    {
                        XMLFilesService.ArchiveXmlFile(filesList[i], System.IO.Path.Combine(RadiantConfiguration.RadiantXMLFilePath, "Archive"), RadiantConfiguration.RadiantCompressArchiveTLD);
                    }
                    else
                    {
                        XMLFilesService.ArchiveXmlFile(filesList[i], System.IO.Path.Combine(RadiantConfiguration.RadiantXMLFilePath, "Error"));
                    }

                    System.Threading.Thread.Sleep(RadiantConfiguration.RadiantFileProcessDelay);
                }
            }

            return isAllFilesProcessed;
        }

        private bool ProcessSOSExportXMLFiles()
        {
            if (!RadiantConfiguration.RadiantProcessSOS)
            {
                return true;
            }

            FileInfo[] filesList = XMLFilesService.GetXmlFileList(RadiantConfiguration.RadiantSOSXMLFilePath, RadiantConfiguration.RadiantSOSExportXMLFileMask);

            if ((filesList == null) || (filesList.Length == 0))
            {
                return true;
            }

            int numOfFilesToProcess = filesList.Length;
            bool isAllFilesProcessed = true;

            if (numOfFilesToProcess > RadiantConfiguration.RadiantNumberOfSOSFilePerProcess)
            {
                numOfFilesToProcess = RadiantConfiguration.RadiantNumberOfSOSFilePerProcess;
                isAllFilesProcessed = false;
            }

            for (int i = 0; i < numOfFilesToProcess; i++)
            {
                if (!this.IsFileLocked(filesList[i].FullName))
                {
                    SOSXML sosXMLFile = new SOSXML(filesList[i].FullName);
                    if (sosXMLFile.ProcessExport())
                    {
                        XMLFilesService.ArchiveXmlFile(filesList[i], System.IO.Path.Combine(RadiantConfiguration.RadiantSOSXMLFilePath, "Archive"), RadiantConfiguration.RadiantCompressArchiveSOS);
                    }
                    else
                    {
                        XMLFilesService.ArchiveXmlFile(filesList[i], System.IO.Path.Combine(RadiantConfiguration.RadiantSOSXMLFilePath, "Error"));
                    }

                    System.Threading.Thread.Sleep(RadiantConfiguration.RadiantFileProcessDelay);
                }
            }

            if (!isAllFilesProcessed)
            {
                POSHelper.OnError((long)SOSRecords.EntityId, "SOS Process Error", "SOS Process Error. Number of files that could not be processed is greater than the limit of RadiantNumberOfSOSFilePerProcess.", string.Empty);
            }

            return isAllFilesProcessed;
        }

        private bool ProcessLiteSumExportXMLFiles(bool closed)
        {
            if (!RadiantConfiguration.RadiantProcessLiteSum)
            {
                return true;
            }

            FileInfo[] filesList = XMLFilesService.GetXmlFileList(RadiantConfiguration.RadiantLiteSumXMLFilePath, (closed) ? RadiantConfiguration.RadiantLiteSumExportClosedXMLFileMask : RadiantConfiguration.RadiantLiteSumExportOpenXMLFileMask);

            if ((filesList == null) || (filesList.Length == 0))
            {
                return true;
            }

            int numOfFilesToProcess = filesList.Length;
            bool isAllFilesProcessed = true;
            bool isAnyFileProcess = false;

            if (numOfFilesToProcess > RadiantConfiguration.RadiantNumberOfLiteSumFilePerProcess)
            {
                numOfFilesToProcess = RadiantConfiguration.RadiantNumberOfLiteSumFilePerProcess;
                isAllFilesProcessed = false;
            }

            for (int i = 0; i < numOfFilesToProcess; i++)
            {
                if (File.Exists(filesList[i].FullName))
                {
                    if (filesList[i].Name.IndexOf("of") != -1)
                    {
                        // clean up file name
                        string filename = filesList[i].Name;
                        int totals = Convert.ToInt16(filename.Substring(filename.LastIndexOf('f') + 1, filename.LastIndexOf('.') - filename.LastIndexOf('f') - 1));

                        List<FileInfo> filesListGroup = new List<FileInfo>();

                        for (int j = 1; j <= totals; j++)
                        {
                            string check = string.Format("{0}\\{1}{2}{3}", filesList[0].DirectoryName, filename.Substring(0, filename.LastIndexOf('_') + 1), j, filename.Substring(filename.LastIndexOf('o')));
                            if (File.Exists(check))
                            {
                                if (!IsFileLocked(check))
                                {
                                    filesListGroup.Add(new FileInfo(check));
                                }
                            }
                            else
                            {
                                check = string.Format("{0}\\{1}{2:D4}{3}", filesList[0].DirectoryName, filename.Substring(0, filename.LastIndexOf('_') + 1), j, filename.Substring(filename.LastIndexOf('o')));
                                if (File.Exists(check))
                                {
                                    if (!IsFileLocked(check))
                                    {
                                        filesListGroup.Add(new FileInfo(check));
                                    }
                                }
                            }
                        }

                        FileInfo[] filesInGroup = filesListGroup.ToArray();
                        if (filesInGroup != null && filesInGroup.Length == totals)
                        {
                            string mergedFilename = string.Format("{0}\\MERGED-{1}.xml", filesList[0].DirectoryName, filename.Substring(0, filename.LastIndexOf('_')));
                            string mergedFilenameZip = string.Format("{0}.zip", filename.Substring(0, filename.LastIndexOf('_')));

                            if (MergeLiteSumXMLFiles(filesInGroup, mergedFilename))
                            {
                                FileInfo mergedFileInfo = new FileInfo(mergedFilename);
                                LiteSumXML liteSumXMLFile = new LiteSumXML(mergedFilename);

                                if (liteSumXMLFile.ProcessExport())
                                {
                                    XMLFilesService.ArchiveXmlFile(filesInGroup, System.IO.Path.Combine(RadiantConfiguration.RadiantLiteSumXMLFilePath, "Archive"), RadiantConfiguration.RadiantCompressArchiveLiteSum, mergedFilenameZip);
                                    XMLFilesService.ArchiveXmlFile(mergedFileInfo, System.IO.Path.Combine(RadiantConfiguration.RadiantLiteSumXMLFilePath, "Archive"), RadiantConfiguration.RadiantCompressArchiveLiteSum, mergedFilenameZip);
                                    isAnyFileProcess = true;
                                }
                                else
                                {
                                    foreach (FileInfo fileInGroup in filesInGroup)
                                    {
                                        XMLFilesService.ArchiveXmlFile(fileInGroup, System.IO.Path.Combine(RadiantConfiguration.RadiantLiteSumXMLFilePath, "Error"));
                                    }

                                    XMLFilesService.ArchiveXmlFile(mergedFileInfo, System.IO.Path.Combine(RadiantConfiguration.RadiantLiteSumXMLFilePath, "Error"));
                                }
                            }
                            else
                            {
                                foreach (FileInfo fileInGroup in filesInGroup)
                                {
                                    XMLFilesService.ArchiveXmlFile(fileInGroup, System.IO.Path.Combine(RadiantConfiguration.RadiantLiteSumXMLFilePath, "Error"));
                                }
                            }

                            System.Threading.Thread.Sleep(RadiantConfiguration.RadiantFileProcessDelay);
                        }
                    }
                    else
                    {
                        if (!this.IsFileLocked(filesList[i].FullName))
                        {
                            LiteSumXML liteSumXMLFile = new LiteSumXML(filesList[i].FullName);
                            if (liteSumXMLFile.ProcessExport())
                            {
                                XMLFilesService.ArchiveXmlFile(filesList[i], System.IO.Path.Combine(RadiantConfiguration.RadiantLiteSumXMLFilePath, "Archive"), RadiantConfiguration.RadiantCompressArchiveLiteSum);
                            }
                            else
                            {
                                XMLFilesService.ArchiveXmlFile(filesList[i], System.IO.Path.Combine(RadiantConfiguration.RadiantLiteSumXMLFilePath, "Error"));
                            }

                            System.Threading.Thread.Sleep(RadiantConfiguration.RadiantFileProcessDelay);
                        }
                    }
                }
            }

            if (!isAnyFileProcess && !isAllFilesProcessed)
            {
                POSHelper.OnError((long)LiteSumRecords.EntityId, "LiteSum Process Error", "LiteSum Process Error. Number of files that could not be processed is greater than the limit of RadiantNumberOfLiteSumFilePerProcess.", string.Empty);
            }

            return isAllFilesProcessed;
        }

        private bool MergeLiteSumXMLFiles(FileInfo[] fileList, string mergedFileName)
        {
            bool success = true;

            try
            {
                XmlNode newNode = null;
                XmlDocument mergedDoc = new XmlDocument();
                XmlNode root = mergedDoc.CreateElement("RadiantDocument");
                mergedDoc.AppendChild(root);
                XmlNode nodeRadiantDoc = mergedDoc.SelectSingleNode("/RadiantDocument");
                XmlDocument tempDoc = new XmlDocument();
                tempDoc.XmlResolver = null;

                foreach (FileInfo file in fileList)
                {
                    tempDoc.Load(file.FullName);
                    if (mergedDoc.SelectSingleNode("/RadiantDocument").Attributes["CreationTimestamp"] == null)
                    {
                        XmlAttribute attr = root.OwnerDocument.CreateAttribute("CreationTimestamp");
                        attr.Value = tempDoc.SelectSingleNode("/RadiantDocument").Attributes["CreationTimestamp"].Value;
                        mergedDoc.SelectSingleNode("/RadiantDocument").Attributes.Append(attr);
                    }

                    foreach (XmlNode news in tempDoc.SelectNodes("/RadiantDocument/BusinessDate"))
                    {
                        newNode = mergedDoc.ImportNode(news, true);
                        mergedDoc.DocumentElement.AppendChild(newNode);
                    }

                    foreach (XmlNode news in tempDoc.SelectNodes("/RadiantDocument/SalesByItemTran[ExternalId = '999998' or SalesItemType = 'SVC Reload' or SalesItemType = 'Stored Value Card']"))
                    {
                        newNode = mergedDoc.ImportNode(news, true);
                        mergedDoc.DocumentElement.AppendChild(newNode);
                    }

                    foreach (XmlNode news in tempDoc.SelectNodes("/RadiantDocument/DiscountByEmployeeShift"))
                    {
                        newNode = mergedDoc.ImportNode(news, true);
                        mergedDoc.DocumentElement.AppendChild(newNode);
                    }

                    foreach (XmlNode news in tempDoc.SelectNodes("/RadiantDocument/MoniesByMopEmployeeShift"))
                    {
                        newNode = mergedDoc.ImportNode(news, true);
                        mergedDoc.DocumentElement.AppendChild(newNode);
                    }

                    foreach (XmlNode news in tempDoc.SelectNodes("/RadiantDocument/ServiceChargeByEmployeeShift"))
                    {
                        newNode = mergedDoc.ImportNode(news, true);
                        mergedDoc.DocumentElement.AppendChild(newNode);
                    }

                    foreach (XmlNode news in tempDoc.SelectNodes("/RadiantDocument/DrawerEventByMopEmployeeShift"))
                    {
                        newNode = mergedDoc.ImportNode(news, true);
                        mergedDoc.DocumentElement.AppendChild(newNode);
                    }

                    foreach (XmlNode news in tempDoc.SelectNodes("/RadiantDocument/OperStatsByEmployeeShift"))
                    {
                        newNode = mergedDoc.ImportNode(news, true);
                        mergedDoc.DocumentElement.AppendChild(newNode);
                    }

                    foreach (XmlNode news in tempDoc.SelectNodes("/RadiantDocument/TaxReportCategory"))
                    {
                        newNode = mergedDoc.ImportNode(news, true);
                        mergedDoc.DocumentElement.AppendChild(newNode);
                    }

                    foreach (XmlNode news in tempDoc.SelectNodes("/RadiantDocument/TaxExemptSales"))
                    {
                        newNode = mergedDoc.ImportNode(news, true);
                        mergedDoc.DocumentElement.AppendChild(newNode);
                    }

                    foreach (XmlNode news in tempDoc.SelectNodes("/RadiantDocument/SampleItems"))
                    {
                        newNode = mergedDoc.ImportNode(news, true);
                        mergedDoc.DocumentElement.AppendChild(newNode);
                    }

                    foreach (XmlNode news in tempDoc.SelectNodes("/RadiantDocument/NonResettableTotals"))
                    {
                        newNode = mergedDoc.ImportNode(news, true);
                        mergedDoc.DocumentElement.AppendChild(newNode);
                    }

                    foreach (XmlNode news in tempDoc.SelectNodes("/RadiantDocument/SiteInformation"))
                    {
                        newNode = mergedDoc.ImportNode(news, true);
                        mergedDoc.DocumentElement.AppendChild(newNode);
                    }

                    foreach (XmlNode news in tempDoc.SelectNodes("/RadiantDocument/InformAccount"))
                    {
                        newNode = mergedDoc.ImportNode(news, true);
                        mergedDoc.DocumentElement.AppendChild(newNode);
                    }
                }

                mergedDoc.Save(mergedFileName);
            }
            catch (Exception exc)
            {
                POSHelper.OnError((long)StoreInfoService.GetEntityId(), "LiteSum Files Merge Error", string.Format("Failed to merge LiteSum export XML Files [{0}]. Exception: {1}", mergedFileName, exc.ToString()), "Failed to merge LiteSum export xml files to {0}. Exception: {1}", mergedFileName, exc.ToString());
                success = false;
            }

            return success;
        }


        private bool IsFileLocked(string filePath)
        {
            try
            {
                using (File.Open(filePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None))
                {
                    return false;
                }
            }
            catch (IOException)
            {
                return true;
            }
        }

        public static bool FileReadyForImmediateProcessing(string fileName)
        {
            bool readyForProcessing = false;

            if (fileName.IndexOf("of") == -1)
            {
                readyForProcessing = true;    
            }
            else
            {
                int totalFiles = Convert.ToInt16(fileName.Substring(fileName.LastIndexOf('f') + 1, fileName.LastIndexOf('.') - fileName.LastIndexOf('f') - 1));
                int currentFileIndex = Convert.ToInt16(fileName.Substring(fileName.LastIndexOf('_') + 1, fileName.LastIndexOf('f') - fileName.LastIndexOf('_') - 2));

                if (currentFileIndex == totalFiles)
                {
                    readyForProcessing = true;
                }
            }

            return readyForProcessing;
        }

        public static bool SystemReadyForImmediateProcessing()
        {
            bool processImmediately = true;

            if (RadiantConfiguration.RadiantFileWatcherFileLimit > 0)
            {
                FileInfo[] openFilesList = XMLFilesService.GetXmlFileList(RadiantConfiguration.RadiantLiteSumXMLFilePath, RadiantConfiguration.RadiantLiteSumExportOpenXMLFileMask);
                FileInfo[] closedFilesList = XMLFilesService.GetXmlFileList(RadiantConfiguration.RadiantLiteSumXMLFilePath, RadiantConfiguration.RadiantLiteSumExportClosedXMLFileMask);

                if ((openFilesList != null) && (closedFilesList != null) && (openFilesList.Length + closedFilesList.Length > RadiantConfiguration.RadiantFileWatcherFileLimit))
                {
                    processImmediately = false;
                }
            }

            return processImmediately;
        }
    }
}
