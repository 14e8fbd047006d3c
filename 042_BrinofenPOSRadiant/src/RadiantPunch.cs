using System;
using System.IO;
using RENVATEC.Utilities;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Common.Data;
using Brinofen.Services.LiveLink;
using System.Data.SqlClient;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Brinofen.POS.Radiant
{
    public class RadiantPunch
    {
        private string XMLFilePath { get; set; }
        private string XMLFileArchivePath { get; set; }
        private string XMLFileErrorPath { get; set; }
        private string DBConnectionString { get; set; }
        private FileInfo[] PunchExportXMLFileList { get; set; }
        private FileInfo[] PunchExportChecksumXMLFileList { get; set; }
        private bool Reprocess { get; set; }
        private string ReprocessDate { get; set; }

        private string PunchExportXMLFileMask = "PunchExport_2*.xml";
        private string PunchExportChecksumXMLFileMask = "ExportPunchChecksum_2*.xml";

        public RadiantPunch()
        {
            XMLFilePath = RadiantConfiguration.RadiantPunchXMLFilePath;
            XMLFileArchivePath = System.IO.Path.Combine(XMLFilePath, "Archive");
            XMLFileErrorPath = System.IO.Path.Combine(XMLFilePath, "Error");
            Reprocess = false;
            ReprocessDate = "";
        }

        public void ProcessExportXMLFiles()
        {
            ProcessExportXMLFiles(false);
        }
        private void ProcessExportXMLFiles(bool resend)
        {
            if (resend)
            {
                string strChecksumFilePattern = string.Format("ExportPunchChecksum_RESEND_{0}_2*.xml", ReprocessDate);
                PunchExportChecksumXMLFileList = XMLFilesService.GetXmlFileList(XMLFilePath, strChecksumFilePattern);
                string strExportFilePattern = string.Format("PunchExport_Closed_{0}_2*.xml", ReprocessDate);
                PunchExportXMLFileList = XMLFilesService.GetXmlFileList(XMLFilePath, strExportFilePattern);
            }
            else
            {
                PunchExportChecksumXMLFileList = XMLFilesService.GetXmlFileList(XMLFilePath, PunchExportChecksumXMLFileMask);
                PunchExportXMLFileList = XMLFilesService.GetXmlFileList(XMLFilePath, PunchExportXMLFileMask);
            }

            if (ProcessPunchExportXMLFiles(resend))
            {
                ProcessPunchExportChecksumExportXMLFiles(resend);
            }

            XMLFilesService.DeleteArchivedXmlFiles(XMLFileArchivePath, RadiantConfiguration.RadiantArchiveDaysBeforeObsolete);
            XMLFilesService.DeleteArchivedXmlFiles(XMLFileErrorPath, RadiantConfiguration.RadiantErrorDaysBeforeObsolete);
        }

        private bool ProcessPunchExportXMLFiles(bool resend)
        {
            if (PunchExportXMLFileList == null)
            {
                return true;
            }
            int noOfFileToBeProcessed = PunchExportXMLFileList.Length;
            bool allFilesProcessed = true;

            if (noOfFileToBeProcessed > RadiantConfiguration.RadiantNumberOfFilePerProcess)
            {
                noOfFileToBeProcessed = RadiantConfiguration.RadiantNumberOfFilePerProcess;
                allFilesProcessed = false;
            }

            for (int i = 0; i < noOfFileToBeProcessed; i++)
            {
                PunchXML punchXML = new PunchXML(PunchExportXMLFileList[i].FullName);

                if (punchXML.ProcessExport())
                {
                    XMLFilesService.ArchiveXmlFile(PunchExportXMLFileList[i], XMLFileArchivePath);
                }
                else
                {
                    XMLFilesService.ArchiveXmlFile(PunchExportXMLFileList[i], XMLFileErrorPath);
                }
            }
            
            return allFilesProcessed; 
        }

        private void ProcessPunchExportChecksumExportXMLFiles(bool resend)
        {
            if (PunchExportChecksumXMLFileList == null)
            {
                return;
            }

            for (int i = 0; i < PunchExportChecksumXMLFileList.Length; i++)
            {
                PunchChecksumXML punchChecksumXML = new PunchChecksumXML(PunchExportChecksumXMLFileList[i].FullName);

                if (punchChecksumXML.ProcessChecksum())
                {
                    XMLFilesService.ArchiveXmlFile(PunchExportChecksumXMLFileList[i], XMLFileArchivePath);
                }
                else
                {
                    XMLFilesService.ArchiveXmlFile(PunchExportChecksumXMLFileList[i], XMLFileErrorPath);
                }
            }
        }

    }
    #region Checksum XSD
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class TimePunchChecksum
    {

        private TimePunchChecksumTimePunch timePunchField;

        private int versionField;

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public TimePunchChecksumTimePunch TimePunch
        {
            get
            {
                return this.timePunchField;
            }
            set
            {
                this.timePunchField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int Version
        {
            get
            {
                return this.versionField;
            }
            set
            {
                this.versionField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class TimePunchChecksumTimePunch
    {

        private string locationNumberField;

        private string oraclePersonIdField;

        private long posEmployeeNumberField;

        private System.DateTime punchTimestampField;

        private string shiftIdField;

        private string punchTypeField;

        private System.Nullable<int> jobIdField;

        private string jobDescriptionField;

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string LocationNumber
        {
            get
            {
                return this.locationNumberField;
            }
            set
            {
                this.locationNumberField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable = true)]
        public string OraclePersonId
        {
            get
            {
                return this.oraclePersonIdField;
            }
            set
            {
                this.oraclePersonIdField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public long PosEmployeeNumber
        {
            get
            {
                return this.posEmployeeNumberField;
            }
            set
            {
                this.posEmployeeNumberField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public System.DateTime PunchTimestamp
        {
            get
            {
                return this.punchTimestampField;
            }
            set
            {
                this.punchTimestampField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftId
        {
            get
            {
                return this.shiftIdField;
            }
            set
            {
                this.shiftIdField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PunchType
        {
            get
            {
                return this.punchTypeField;
            }
            set
            {
                this.punchTypeField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable = true)]
        public System.Nullable<int> JobId
        {
            get
            {
                return this.jobIdField;
            }
            set
            {
                this.jobIdField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string JobDescription
        {
            get
            {
                return this.jobDescriptionField;
            }
            set
            {
                this.jobDescriptionField = value;
            }
        }
    }
    #endregion

    public class PunchChecksumXML
    {
        private TimePunchChecksum PunchChecksumExport { get; set; }
        private int EntityId { get; set; }
        public bool ValidationStatus { get; set; }
        private string XMLFileName { get; set; }

        public PunchChecksumXML(string xmlFileName)
        {
            XMLFileName = xmlFileName;
            EntityId = StoreInfoService.GetEntityId();
            ValidationStatus = true;
        }

        public bool ProcessChecksum()
        {
            bool success = true;
            if (EntityId <= 0)
            {
                MxLogger.LogError(MxLogger.LogCategory.DataIntegration, "Invalid Entity Id.");
                success = false;
                return success;
            }

            try
            {
                using (StreamReader reader = new StreamReader(XMLFileName))
                {
                    XmlSerializer serializer = new XmlSerializer(typeof(TimePunchChecksum));
                    PunchChecksumExport = (TimePunchChecksum)serializer.Deserialize(reader);
                    reader.Close();
                }
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.DataIntegration, "Fail to open punch checksum export xml file [{0}]. Exception: {1}", XMLFileName, ex.ToString());
                success = false;
                return success;
            }

            if (PunchChecksumExport != null)
            {
                ProcessPunchExportCheckSum(PunchChecksumExport);
            }
            else
            {
                MxLogger.LogError(MxLogger.LogCategory.DataIntegration, "No date to process in punch checksum export xml file [{0}].", XMLFileName);
                success = false;
            }
            return success;
        }

        private void ProcessPunchExportCheckSum(TimePunchChecksum checksumExport)
        {
            // We are no longer processing checksum data
            return;
        }

        private void Submit(SalesList transactionRecords)
        {
            bool success = true;
            SqlTransaction transactionMX = null;

            if (transactionRecords != null)
            {
                try
                {
                    if ((transactionMX = DataHelper.BeginTransaction()) == null)
                    {
                        throw new MxException("Failed to begin SQL transaction. Critical error!");
                    }
                    //Insert Sales Main DDL
                    SalesMainService.InsertSalesMain(transactionRecords, transactionMX);
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.DataIntegration, "Exception occurred inserting transaction records for EntityID:[{0}]. Exception: {1}", EntityId, ex.ToString());
                    success = false;
                }
                finally
                {
                    if (success)
                        DataHelper.CommitTransaction(transactionMX);
                    else
                    {
                        DataHelper.RollbackTransaction(transactionMX);
                        throw new MxException("Failed to submit SQL transaction. Critical error!");
                    }
                }
            }
        }
    }

    public class PunchXML
    {
        private TimePunchExport PunchExport { get; set; }
        private int EntityId { get; set; }
        private string XMLFileName { get; set; }
        private string ServiceTypeMappings { get; set; }

        public PunchXML(string xmlFileName)
        {
            XMLFileName = xmlFileName;
            EntityId = StoreInfoService.GetEntityId();
        }

        public bool ProcessExport()
        {
            bool success = true;

            if (EntityId <= 0)
            {
                MxLogger.LogError(MxLogger.LogCategory.DataIntegration, "Invalid Entity Id.");
                success = false;
                return success;
            }

            try
            {
                using (StreamReader reader = new StreamReader(XMLFileName))
                {
                    XmlSerializer serializer = new XmlSerializer(typeof(TimePunchExport));
                    PunchExport = (TimePunchExport)serializer.Deserialize(reader);
                    reader.Close();
                }
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.DataIntegration, "Fail to open punch export xml file [{0}]. Exception: {1}", XMLFileName, ex.ToString());
                success = false;
                return success;
            }

            if (PunchExport != null)
            {
                if (PunchExport.TimePunch != null)
                {
                    foreach (TimePunchExportTimePunch timePunch in PunchExport.TimePunch)
                    {
                        try
                        {
                            ProcessTransaction(timePunch);
                        }
                        catch (Exception ex)
                        {
                            MxLogger.LogError(MxLogger.LogCategory.DataIntegration, "Exception occurred transferring transaction records for EntityID:[{0}]. Exception: {1}", EntityId, ex.ToString());
                            success = false;
                        }
                    }
                }
            }

            return success;
        }

        private void ProcessTransaction(TimePunchExportTimePunch timePunch)
        {
            SalesList records = GetTimePunchRecords(timePunch);
            Submit(records);
        }

        private SalesList GetTimePunchRecords(TimePunchExportTimePunch timePunch)
        {
            SalesList timePunches = new SalesList();

            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.TimeAndAttendance);

            string recordSubtype;
            string transactionType;
            // I was not able to match the PunchType codes to the SalesRecordSubtype enum because we already had random 4 digit numbers assigned as other types
            switch (Convert.ToInt16(timePunch.PunchType))
            {
                case 1: // Clock in Breaks (Lunch In)
                    recordSubtype = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.LunchIn);
                    transactionType = EnumUtils<TransactionType>.GetClassName(TransactionType.TimeAndAttendance_LunchIn);
                    break;
                case 2: // Clock Out Breaks (Lunch Out)
                    recordSubtype = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.LunchOut);
                    transactionType = EnumUtils<TransactionType>.GetClassName(TransactionType.TimeAndAttendance_LunchOut);
                    break;
                case 5: // Clock In (Shift Start)
                    recordSubtype = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.ClockIn);
                    transactionType = EnumUtils<TransactionType>.GetClassName(TransactionType.TimeAndAttendance_ClockIn);
                    break;
                case 6: // Clock Out (Shift End)
                    recordSubtype = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.ClockOut);
                    transactionType = EnumUtils<TransactionType>.GetClassName(TransactionType.TimeAndAttendance_ClockOut);
                    break;
                case 3: // Clock in Job
                    recordSubtype = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.JobStart);
                    transactionType = EnumUtils<TransactionType>.GetClassName(TransactionType.TimeAndAttendance_JobStart);
                    break;
                case 4: // Job End (Clock Out Job)
                    recordSubtype = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.JobEnd);
                    transactionType = EnumUtils<TransactionType>.GetClassName(TransactionType.TimeAndAttendance_JobEnd);
                    break;
                default:
                    // We do not recognize the PunchType
                    recordSubtype = "Undefined";
                    transactionType = "Undefined TAA type " + timePunch.PunchType.ToString();
                    break;
            }

            long businessDate = 0;
            double quantity = 1;
            Decimal amount = 0;
            int transactionNum = 0;
            long workstationId = 0;
            DateTime shiftStartDate = timePunch.PunchTimestamp.Date;

            string transactionTime = timePunch.PunchTimestamp.ToString("yyyy-MM-dd HH:mm:ss");
            int posEmployeeId = timePunch.PosEmployeeNumber;
            string empId = timePunch.OraclePersonId ?? "";
            string jobId = timePunch.JobId.ToString();
            int shiftId = timePunch.ShiftId;
            string jobDescription = timePunch.JobDescription;


            //Add time punch records
            Sales timePunchRecord = new Sales(0, recordType, transactionNum, recordSubtype, EntityId, shiftId,
                transactionTime, quantity, amount, posEmployeeId,
                empId, jobDescription, 0, businessDate, jobId,
                0, 0, 0, Decimal.Zero, "",
                DateTime.Now, transactionType, workstationId, 0, null, 0, shiftStartDate, 0, 0);
            timePunches.Add(timePunchRecord);

            return timePunches;
        }

        private void Submit(SalesList transactionRecords)
        {

            bool success = true;

            SqlTransaction transactionMX = null;

            if (transactionRecords != null)
            {
                try
                {
                    transactionMX = DataHelper.BeginTransaction();
                    if (transactionMX == null)
                    {
                        throw new MxException("Failed to begin SQL transaction. Critical error!");
                    }
                    //Insert Sales Main DDL
                    SalesMainService.InsertSalesMain(transactionRecords, transactionMX);
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.DataIntegration, "Exception occurred inserting transaction records for EntityID:[{0}]. Exception: {1}", EntityId, ex.ToString());
                    success = false;
                }
                finally
                {
                    if (success)
                        DataHelper.CommitTransaction(transactionMX);
                    else
                    {
                        DataHelper.RollbackTransaction(transactionMX);
                        throw new MxException("Failed to submit SQL transaction. Critical error!");
                    }
                }
            }
        }
    }
    
    #region Punch XSD

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class TimePunchExport
    {

        private TimePunchExportTimePunch[] timePunchField;

        private int versionField;

        [System.Xml.Serialization.XmlElementAttribute("TimePunch", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public TimePunchExportTimePunch[] TimePunch
        {
            get
            {
                return this.timePunchField;
            }
            set
            {
                this.timePunchField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int Version
        {
            get
            {
                return this.versionField;
            }
            set
            {
                this.versionField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class TimePunchExportTimePunch
    {

        private int locationNumberField;

        private string oraclePersonIdField;

        private int posEmployeeNumberField;

        private System.DateTime punchTimestampField;

        private int shiftIdField;

        private string punchTypeField;

        private System.Nullable<int> jobIdField;

        private string jobDescriptionField;

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int LocationNumber
        {
            get
            {
                return this.locationNumberField;
            }
            set
            {
                this.locationNumberField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable = true)]
        public string OraclePersonId
        {
            get
            {
                return this.oraclePersonIdField;
            }
            set
            {
                this.oraclePersonIdField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int PosEmployeeNumber
        {
            get
            {
                return this.posEmployeeNumberField;
            }
            set
            {
                this.posEmployeeNumberField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public System.DateTime PunchTimestamp
        {
            get
            {
                return this.punchTimestampField;
            }
            set
            {
                this.punchTimestampField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int ShiftId
        {
            get
            {
                return this.shiftIdField;
            }
            set
            {
                this.shiftIdField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PunchType
        {
            get
            {
                return this.punchTypeField;
            }
            set
            {
                this.punchTypeField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable = true)]
        public System.Nullable<int> JobId
        {
            get
            {
                return this.jobIdField;
            }
            set
            {
                this.jobIdField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable = true)]
        public string JobDescription
        {
            get
            {
                return this.jobDescriptionField;
            }
            set
            {
                this.jobDescriptionField = value;
            }
        }
    }
    #endregion

    #region Checksum XSD from Radiant

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class ExportChecksum
    {

        private string business_dateField;

        private System.DateTime open_timeField;

        private System.DateTime closed_timeField;

        private int tran_countField;

        private decimal debit_totalField;

        private int detail_countField;

        private int versionField;

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string business_date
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

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public System.DateTime open_time
        {
            get
            {
                return this.open_timeField;
            }
            set
            {
                this.open_timeField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public System.DateTime closed_time
        {
            get
            {
                return this.closed_timeField;
            }
            set
            {
                this.closed_timeField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int tran_count
        {
            get
            {
                return this.tran_countField;
            }
            set
            {
                this.tran_countField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public decimal debit_total
        {
            get
            {
                return this.debit_totalField;
            }
            set
            {
                this.debit_totalField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int detail_count
        {
            get
            {
                return this.detail_countField;
            }
            set
            {
                this.detail_countField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int Version
        {
            get
            {
                return this.versionField;
            }
            set
            {
                this.versionField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, Namespace = "http://tempuri.org/ChecksumDs.xsd")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "http://tempuri.org/ChecksumDs.xsd", IsNullable = false)]
    public class ChecksumDs
    {

        private ChecksumDsTime_Punch_Sync[] itemsField;

        [System.Xml.Serialization.XmlElementAttribute("Time_Punch_Sync")]
        public ChecksumDsTime_Punch_Sync[] Items
        {
            get
            {
                return this.itemsField;
            }
            set
            {
                this.itemsField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, Namespace = "http://tempuri.org/ChecksumDs.xsd")]
    public class ChecksumDsTime_Punch_Sync
    {

        private string locationNumberField;

        private string oraclePersonIdField;

        private long posEmployeeNumberField;

        private bool posEmployeeNumberFieldSpecified;

        private System.DateTime punchTimestampField;

        private bool punchTimestampFieldSpecified;

        private string shiftIdField;

        private int punchTypeField;

        private bool punchTypeFieldSpecified;

        private string jobIdField;

        private string jobDescriptionField;

        public string LocationNumber
        {
            get
            {
                return this.locationNumberField;
            }
            set
            {
                this.locationNumberField = value;
            }
        }

        public string OraclePersonId
        {
            get
            {
                return this.oraclePersonIdField;
            }
            set
            {
                this.oraclePersonIdField = value;
            }
        }

        public long PosEmployeeNumber
        {
            get
            {
                return this.posEmployeeNumberField;
            }
            set
            {
                this.posEmployeeNumberField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PosEmployeeNumberSpecified
        {
            get
            {
                return this.posEmployeeNumberFieldSpecified;
            }
            set
            {
                this.posEmployeeNumberFieldSpecified = value;
            }
        }

        public System.DateTime PunchTimestamp
        {
            get
            {
                return this.punchTimestampField;
            }
            set
            {
                this.punchTimestampField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PunchTimestampSpecified
        {
            get
            {
                return this.punchTimestampFieldSpecified;
            }
            set
            {
                this.punchTimestampFieldSpecified = value;
            }
        }

        public string ShiftId
        {
            get
            {
                return this.shiftIdField;
            }
            set
            {
                this.shiftIdField = value;
            }
        }

        public int PunchType
        {
            get
            {
                return this.punchTypeField;
            }
            set
            {
                this.punchTypeField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PunchTypeSpecified
        {
            get
            {
                return this.punchTypeFieldSpecified;
            }
            set
            {
                this.punchTypeFieldSpecified = value;
            }
        }

        public string JobId
        {
            get
            {
                return this.jobIdField;
            }
            set
            {
                this.jobIdField = value;
            }
        }

        public string JobDescription
        {
            get
            {
                return this.jobDescriptionField;
            }
            set
            {
                this.jobDescriptionField = value;
            }
        }
    }
    #endregion
}
