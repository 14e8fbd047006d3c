using System;

namespace Brinofen.Common.POSixml
{
    public class SalesMain
    {
        public long SalesMainID { get; set; }
        public string RecordType { get; set; }
        public long TransactionID { get; set; }
        public string RecordSubType { get; set; }
        public int EntityID { get; set; }
        public int RegisterID { get; set; }
        public string PollDate { get; set; }
        public double PollCount { get; set; }
        public decimal PollAmount { get; set; }
        public int ClerkID { get; set; }
        public string ClerkName { get; set; }
        public string CustomerID { get; set; }
        public int Synced { get; set; }
        public long PLUCodeID { get; set; }
        public string PLUCode { get; set; }
        public int SequenceNo { get; set; }
        public int Flag { get; set; }
        public int ApplyTax { get; set; }
        public decimal ItemTax { get; set; }
        public decimal ItemDiscount { get; set; }
        public string PriceLevel { get; set; }
        public DateTime DateAdded { get; set; }
        public string SubTypeDescription { get; set; }
        public long POSTransactionID { get; set; }
        public int TransactionVersion { get; set; }
        public string SyncToken { get; set; }       
        public long ParentId { get; set; }
        public DateTime BusinessDay { get; set; }
        public long ItemNumber { get; set; }
        public long ParentItemNumber { get; set; }

        public SalesMain()
        { }
        public SalesMain(long salesMainID, string recordType, long transactionID, string recordSubType, int entityID, int registerID, string pollDate, double pollCount, decimal pollAmount, int clerkID, string clerkName, string customerID, int synced, long pluCodeID, string pluCode, int sequenceNo, int flag, int applyTax, decimal itemTax, decimal itemDiscount, string priceLevel, DateTime dateAdded, string subTypeDescription, long posTransactionID, int transactionVersion, string syncToken, long parentId, DateTime businessDay, long itemNumber, long parentItemNumber):this()
        {
            SalesMainID = salesMainID;
            RecordType = recordType;
            TransactionID = transactionID;
            RecordSubType = recordSubType;
            EntityID = entityID;
            RegisterID = registerID;
            PollDate = pollDate;
            PollCount = pollCount;
            PollAmount = pollAmount;
            ClerkID = clerkID;
            ClerkName = clerkName;
            CustomerID = customerID;
            Synced = synced;
            PLUCodeID = pluCodeID;
            PLUCode = pluCode;
            SequenceNo = sequenceNo;
            Flag = flag;
            ApplyTax = applyTax;
            ItemTax = itemTax;
            ItemDiscount = itemDiscount;
            PriceLevel = priceLevel;
            DateAdded = dateAdded;
            SubTypeDescription = subTypeDescription;
            POSTransactionID = posTransactionID;
            TransactionVersion = transactionVersion;            
            SyncToken = syncToken;                      
            ParentId = parentId;
            BusinessDay = businessDay;
            ItemNumber = itemNumber;
            ParentItemNumber = parentItemNumber;
        }
        public SalesMain(long salesMainID, string recordType, long transactionID, string recordSubType, int entityID, int registerID, string pollDate, double pollCount, decimal pollAmount, int clerkID, string clerkName, string customerID, int synced, long pluCodeID, string pluCode, int sequenceNo, int flag, int applyTax, decimal itemTax, decimal itemDiscount, string priceLevel, DateTime dateAdded, string subTypeDescription, long posTransactionID, int transactionVersion, string syncToken, long parentId, DateTime businessDay) : this ()
        {
            SalesMainID = salesMainID;
            RecordType = recordType;
            TransactionID = transactionID;
            RecordSubType = recordSubType;
            EntityID = entityID;
            RegisterID = registerID;
            PollDate = pollDate;
            PollCount = pollCount;
            PollAmount = pollAmount;
            ClerkID = clerkID;
            ClerkName = clerkName;
            CustomerID = customerID;
            Synced = synced;
            PLUCodeID = pluCodeID;
            PLUCode = pluCode;
            SequenceNo = sequenceNo;
            Flag = flag;
            ApplyTax = applyTax;
            ItemTax = itemTax;
            ItemDiscount = itemDiscount;
            PriceLevel = priceLevel;
            DateAdded = dateAdded;
            SubTypeDescription = subTypeDescription;
            POSTransactionID = posTransactionID;
            TransactionVersion = transactionVersion;            
            SyncToken = syncToken;                       
            ParentId = parentId;
            BusinessDay = businessDay;
        }
        public SalesMain(SalesMain salesMain)
        {
            SalesMainID = salesMain.SalesMainID;
            RecordType = salesMain.RecordType;
            TransactionID = salesMain.TransactionID;
            RecordSubType = salesMain.RecordSubType;
            EntityID = salesMain.EntityID;
            RegisterID = salesMain.RegisterID;
            PollDate = salesMain.PollDate;
            PollCount = salesMain.PollCount;
            PollAmount = salesMain.PollAmount;
            ClerkID = salesMain.ClerkID;
            ClerkName = salesMain.ClerkName;
            CustomerID = salesMain.CustomerID;
            Synced = salesMain.Synced;
            PLUCodeID = salesMain.PLUCodeID;
            PLUCode = salesMain.PLUCode;
            SequenceNo = salesMain.SequenceNo;
            Flag = salesMain.Flag;
            ApplyTax = salesMain.ApplyTax;
            ItemTax = salesMain.ItemTax;
            ItemDiscount = salesMain.ItemDiscount;
            PriceLevel = salesMain.PriceLevel;
            DateAdded = salesMain.DateAdded;
            SubTypeDescription = salesMain.SubTypeDescription;
            POSTransactionID = salesMain.POSTransactionID;
            TransactionVersion = salesMain.TransactionVersion;            
            SyncToken = salesMain.SyncToken;                      
            ParentId = salesMain.ParentId;
            BusinessDay = salesMain.BusinessDay;
            ItemNumber = salesMain.ItemNumber;
            ParentItemNumber = salesMain.ParentItemNumber;
        }
    }
}

namespace Brinofen.Common.POSixml
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class Sales
    {

        private SalesStoreData[] itemsField;

        [System.Xml.Serialization.XmlElementAttribute("StoreData", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreData[] Items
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

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class SalesStoreDataDate
    {

        private string proc_DateField;

        private bool proc_DateFieldSpecified;

        private SalesStoreDataDateControl[] controlField;

        private SalesStoreDataDateTransact[] transactField;

        private SalesStoreDataDateNRT_Totals[] nRT_TotalsField;

        private SalesStoreDataDateAdjustms[] adjustmsField;

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Proc_Date
        {
            get
            {
                return this.proc_DateField;
            }
            set
            {
                this.proc_DateField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool Proc_DateSpecified
        {
            get
            {
                return this.proc_DateFieldSpecified;
            }
            set
            {
                this.proc_DateFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("Control", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateControl[] Control
        {
            get
            {
                return this.controlField;
            }
            set
            {
                this.controlField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("Transact", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateTransact[] Transact
        {
            get
            {
                return this.transactField;
            }
            set
            {
                this.transactField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("NRT_Totals", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateNRT_Totals[] NRT_Totals
        {
            get
            {
                return this.nRT_TotalsField;
            }
            set
            {
                this.nRT_TotalsField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("Adjustms", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateAdjustms[] Adjustms
        {
            get
            {
                return this.adjustmsField;
            }
            set
            {
                this.adjustmsField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class SalesStoreDataDateControl
    {

        private string checkSumField;

        private string transactCountField;

        private string checkCountField;

        private string adjustMSCountField;

        private string allDayTransCountField;

        private string eODField;

        private string eOD_DateTimeField;

        private string allDayCheckCountField;

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CheckSum
        {
            get
            {
                return this.checkSumField;
            }
            set
            {
                this.checkSumField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string TransactCount
        {
            get
            {
                return this.transactCountField;
            }
            set
            {
                this.transactCountField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CheckCount
        {
            get
            {
                return this.checkCountField;
            }
            set
            {
                this.checkCountField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string AdjustMSCount
        {
            get
            {
                return this.adjustMSCountField;
            }
            set
            {
                this.adjustMSCountField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string AllDayTransCount
        {
            get
            {
                return this.allDayTransCountField;
            }
            set
            {
                this.allDayTransCountField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string EOD
        {
            get
            {
                return this.eODField;
            }
            set
            {
                this.eODField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string EOD_DateTime
        {
            get
            {
                return this.eOD_DateTimeField;
            }
            set
            {
                this.eOD_DateTimeField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string AllDayCheckCount
        {
            get
            {
                return this.allDayCheckCountField;
            }
            set
            {
                this.allDayCheckCountField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class SalesStoreDataDateTransact
    {

        private double tRANS_NOField;

        private bool tRANS_NOFieldSpecified;

        private SalesStoreDataDateTransactCheck[] checkField;

        private SalesStoreDataDateTransactMgr_tran[] mgr_tranField;

        private SalesStoreDataDateTransactPaidouts[] paidoutsField;

        private SalesStoreDataDateTransactTraining[] trainingField;

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TRANS_NO
        {
            get
            {
                return this.tRANS_NOField;
            }
            set
            {
                this.tRANS_NOField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TRANS_NOSpecified
        {
            get
            {
                return this.tRANS_NOFieldSpecified;
            }
            set
            {
                this.tRANS_NOFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("Check", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateTransactCheck[] Check
        {
            get
            {
                return this.checkField;
            }
            set
            {
                this.checkField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("Mgr_tran", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateTransactMgr_tran[] Mgr_tran
        {
            get
            {
                return this.mgr_tranField;
            }
            set
            {
                this.mgr_tranField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("Paidouts", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateTransactPaidouts[] Paidouts
        {
            get
            {
                return this.paidoutsField;
            }
            set
            {
                this.paidoutsField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("Training", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateTransactTraining[] Training
        {
            get
            {
                return this.trainingField;
            }
            set
            {
                this.trainingField = value;
            }
        }
    }
}
