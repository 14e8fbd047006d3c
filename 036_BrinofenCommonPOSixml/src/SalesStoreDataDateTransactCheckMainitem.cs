using System;
using System.Xml.Serialization;

namespace Brinofen.Common.POSixml
{
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class SalesStoreDataDateTransactCheckMainitem
    {
        private short sEQ_MAINField;

        private bool sEQ_MAINFieldSpecified;

        private double iNV_NUMBERField;

        private bool iNV_NUMBERFieldSpecified;

        private short dISC_NBRField;

        private bool dISC_NBRFieldSpecified;

        private bool tAX1FLAGField;

        private bool tAX1FLAGFieldSpecified;

        private bool tAX2FLAGField;

        private bool tAX2FLAGFieldSpecified;

        private bool tAX3FLAGField;

        private bool tAX3FLAGFieldSpecified;

        private bool tAX4FLAGField;

        private bool tAX4FLAGFieldSpecified;

        private short tAXCODEField;

        private bool tAXCODEFieldSpecified;

        private double mULTIPLIERField;

        private bool mULTIPLIERFieldSpecified;

        private short dELETIONField;

        private bool dELETIONFieldSpecified;

        private short dELETION_UField;

        private bool dELETION_UFieldSpecified;

        private bool cOVERField;

        private bool cOVERFieldSpecified;

        private double fULLPRICEField;

        private bool fULLPRICEFieldSpecified;

        private double rEALPRICEField;

        private bool rEALPRICEFieldSpecified;

        private double dISC_AMTField;

        private bool dISC_AMTFieldSpecified;

        private double tAX_INC_1Field;

        private bool tAX_INC_1FieldSpecified;

        private double tAX_INC_2Field;

        private bool tAX_INC_2FieldSpecified;

        private double tAX_INC_3Field;

        private bool tAX_INC_3FieldSpecified;

        private double tAX_INC_4Field;

        private bool tAX_INC_4FieldSpecified;

        private bool cOMPField;

        private bool cOMPFieldSpecified;

        private bool cOMP_APPLField;

        private bool cOMP_APPLFieldSpecified;

        private bool cOUP_APPLField;

        private bool cOUP_APPLFieldSpecified;

        private short sEND_TIMEField;

        private bool sEND_TIMEFieldSpecified;

        private short cOMP_USERField;

        private bool cOMP_USERFieldSpecified;

        private double cOVERSField;

        private bool cOVERSFieldSpecified;

        private short pRICELEVELField;

        private bool pRICELEVELFieldSpecified;

        private bool cOUPONField;

        private bool cOUPONFieldSpecified;

        private bool cP_ZEROField;

        private bool cP_ZEROFieldSpecified;

        private bool cELL_DISCField;

        private bool cELL_DISCFieldSpecified;

        private short dISC_USERField;

        private bool dISC_USERFieldSpecified;

        private bool pAY_DISCField;

        private bool pAY_DISCFieldSpecified;

        private short iTEM_DISCField;

        private bool iTEM_DISCFieldSpecified;

        private short cHK_DISCField;

        private bool cHK_DISCFieldSpecified;

        private double tAX_1Field;

        private bool tAX_1FieldSpecified;

        private double tAX_2Field;

        private bool tAX_2FieldSpecified;

        private double tAX_3Field;

        private bool tAX_3FieldSpecified;

        private double tAX_4Field;

        private bool tAX_4FieldSpecified;

        private bool pREPAREDField;

        private bool pREPAREDFieldSpecified;

        private double sCREEN_NUMField;

        private bool sCREEN_NUMFieldSpecified;

        private string dISC_CODEField;

        private string dISC_NAMEField;

        private string iTEM_DISC_CODEField;

        private string iTEM_DISC_NAMEField;

        private string cHK_DISC_CODEField;

        private string cHK_DISC_NAMEField;

        private string dELETION_CODEField;

        private string dELETION_NAMEField;

        private SalesStoreDataDateTransactCheckMainitemOptions[] optionsField;

        private SalesStoreDataDateTransactCheckMainitemItemdisc[] itemdiscField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short SEQ_MAIN
        {
            get
            {
                return this.sEQ_MAINField;
            }
            set
            {
                this.sEQ_MAINField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool SEQ_MAINSpecified
        {
            get
            {
                return this.sEQ_MAINFieldSpecified;
            }
            set
            {
                this.sEQ_MAINFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double INV_NUMBER
        {
            get
            {
                return this.iNV_NUMBERField;
            }
            set
            {
                this.iNV_NUMBERField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool INV_NUMBERSpecified
        {
            get
            {
                return this.iNV_NUMBERFieldSpecified;
            }
            set
            {
                this.iNV_NUMBERFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short DISC_NBR
        {
            get
            {
                return this.dISC_NBRField;
            }
            set
            {
                this.dISC_NBRField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DISC_NBRSpecified
        {
            get
            {
                return this.dISC_NBRFieldSpecified;
            }
            set
            {
                this.dISC_NBRFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool TAX1FLAG
        {
            get
            {
                return this.tAX1FLAGField;
            }
            set
            {
                this.tAX1FLAGField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX1FLAGSpecified
        {
            get
            {
                return this.tAX1FLAGFieldSpecified;
            }
            set
            {
                this.tAX1FLAGFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool TAX2FLAG
        {
            get
            {
                return this.tAX2FLAGField;
            }
            set
            {
                this.tAX2FLAGField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX2FLAGSpecified
        {
            get
            {
                return this.tAX2FLAGFieldSpecified;
            }
            set
            {
                this.tAX2FLAGFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool TAX3FLAG
        {
            get
            {
                return this.tAX3FLAGField;
            }
            set
            {
                this.tAX3FLAGField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX3FLAGSpecified
        {
            get
            {
                return this.tAX3FLAGFieldSpecified;
            }
            set
            {
                this.tAX3FLAGFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool TAX4FLAG
        {
            get
            {
                return this.tAX4FLAGField;
            }
            set
            {
                this.tAX4FLAGField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX4FLAGSpecified
        {
            get
            {
                return this.tAX4FLAGFieldSpecified;
            }
            set
            {
                this.tAX4FLAGFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short TAXCODE
        {
            get
            {
                return this.tAXCODEField;
            }
            set
            {
                this.tAXCODEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAXCODESpecified
        {
            get
            {
                return this.tAXCODEFieldSpecified;
            }
            set
            {
                this.tAXCODEFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double MULTIPLIER
        {
            get
            {
                return this.mULTIPLIERField;
            }
            set
            {
                this.mULTIPLIERField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MULTIPLIERSpecified
        {
            get
            {
                return this.mULTIPLIERFieldSpecified;
            }
            set
            {
                this.mULTIPLIERFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short DELETION
        {
            get
            {
                return this.dELETIONField;
            }
            set
            {
                this.dELETIONField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DELETIONSpecified
        {
            get
            {
                return this.dELETIONFieldSpecified;
            }
            set
            {
                this.dELETIONFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short DELETION_U
        {
            get
            {
                return this.dELETION_UField;
            }
            set
            {
                this.dELETION_UField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DELETION_USpecified
        {
            get
            {
                return this.dELETION_UFieldSpecified;
            }
            set
            {
                this.dELETION_UFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool COVER
        {
            get
            {
                return this.cOVERField;
            }
            set
            {
                this.cOVERField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool COVERSpecified
        {
            get
            {
                return this.cOVERFieldSpecified;
            }
            set
            {
                this.cOVERFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double FULLPRICE
        {
            get
            {
                return this.fULLPRICEField;
            }
            set
            {
                this.fULLPRICEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool FULLPRICESpecified
        {
            get
            {
                return this.fULLPRICEFieldSpecified;
            }
            set
            {
                this.fULLPRICEFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double REALPRICE
        {
            get
            {
                return this.rEALPRICEField;
            }
            set
            {
                this.rEALPRICEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool REALPRICESpecified
        {
            get
            {
                return this.rEALPRICEFieldSpecified;
            }
            set
            {
                this.rEALPRICEFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double DISC_AMT
        {
            get
            {
                return this.dISC_AMTField;
            }
            set
            {
                this.dISC_AMTField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DISC_AMTSpecified
        {
            get
            {
                return this.dISC_AMTFieldSpecified;
            }
            set
            {
                this.dISC_AMTFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TAX_INC_1
        {
            get
            {
                return this.tAX_INC_1Field;
            }
            set
            {
                this.tAX_INC_1Field = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX_INC_1Specified
        {
            get
            {
                return this.tAX_INC_1FieldSpecified;
            }
            set
            {
                this.tAX_INC_1FieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TAX_INC_2
        {
            get
            {
                return this.tAX_INC_2Field;
            }
            set
            {
                this.tAX_INC_2Field = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX_INC_2Specified
        {
            get
            {
                return this.tAX_INC_2FieldSpecified;
            }
            set
            {
                this.tAX_INC_2FieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TAX_INC_3
        {
            get
            {
                return this.tAX_INC_3Field;
            }
            set
            {
                this.tAX_INC_3Field = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX_INC_3Specified
        {
            get
            {
                return this.tAX_INC_3FieldSpecified;
            }
            set
            {
                this.tAX_INC_3FieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TAX_INC_4
        {
            get
            {
                return this.tAX_INC_4Field;
            }
            set
            {
                this.tAX_INC_4Field = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX_INC_4Specified
        {
            get
            {
                return this.tAX_INC_4FieldSpecified;
            }
            set
            {
                this.tAX_INC_4FieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool COMP
        {
            get
            {
                return this.cOMPField;
            }
            set
            {
                this.cOMPField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool COMPSpecified
        {
            get
            {
                return this.cOMPFieldSpecified;
            }
            set
            {
                this.cOMPFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool COMP_APPL
        {
            get
            {
                return this.cOMP_APPLField;
            }
            set
            {
                this.cOMP_APPLField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool COMP_APPLSpecified
        {
            get
            {
                return this.cOMP_APPLFieldSpecified;
            }
            set
            {
                this.cOMP_APPLFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool COUP_APPL
        {
            get
            {
                return this.cOUP_APPLField;
            }
            set
            {
                this.cOUP_APPLField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool COUP_APPLSpecified
        {
            get
            {
                return this.cOUP_APPLFieldSpecified;
            }
            set
            {
                this.cOUP_APPLFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short SEND_TIME
        {
            get
            {
                return this.sEND_TIMEField;
            }
            set
            {
                this.sEND_TIMEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool SEND_TIMESpecified
        {
            get
            {
                return this.sEND_TIMEFieldSpecified;
            }
            set
            {
                this.sEND_TIMEFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short COMP_USER
        {
            get
            {
                return this.cOMP_USERField;
            }
            set
            {
                this.cOMP_USERField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool COMP_USERSpecified
        {
            get
            {
                return this.cOMP_USERFieldSpecified;
            }
            set
            {
                this.cOMP_USERFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double COVERS
        {
            get
            {
                return this.cOVERSField;
            }
            set
            {
                this.cOVERSField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool COVERSSpecified
        {
            get
            {
                return this.cOVERSFieldSpecified;
            }
            set
            {
                this.cOVERSFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short PRICELEVEL
        {
            get
            {
                return this.pRICELEVELField;
            }
            set
            {
                this.pRICELEVELField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PRICELEVELSpecified
        {
            get
            {
                return this.pRICELEVELFieldSpecified;
            }
            set
            {
                this.pRICELEVELFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool COUPON
        {
            get
            {
                return this.cOUPONField;
            }
            set
            {
                this.cOUPONField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool COUPONSpecified
        {
            get
            {
                return this.cOUPONFieldSpecified;
            }
            set
            {
                this.cOUPONFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool CP_ZERO
        {
            get
            {
                return this.cP_ZEROField;
            }
            set
            {
                this.cP_ZEROField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CP_ZEROSpecified
        {
            get
            {
                return this.cP_ZEROFieldSpecified;
            }
            set
            {
                this.cP_ZEROFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool CELL_DISC
        {
            get
            {
                return this.cELL_DISCField;
            }
            set
            {
                this.cELL_DISCField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CELL_DISCSpecified
        {
            get
            {
                return this.cELL_DISCFieldSpecified;
            }
            set
            {
                this.cELL_DISCFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short DISC_USER
        {
            get
            {
                return this.dISC_USERField;
            }
            set
            {
                this.dISC_USERField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DISC_USERSpecified
        {
            get
            {
                return this.dISC_USERFieldSpecified;
            }
            set
            {
                this.dISC_USERFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool PAY_DISC
        {
            get
            {
                return this.pAY_DISCField;
            }
            set
            {
                this.pAY_DISCField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PAY_DISCSpecified
        {
            get
            {
                return this.pAY_DISCFieldSpecified;
            }
            set
            {
                this.pAY_DISCFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short ITEM_DISC
        {
            get
            {
                return this.iTEM_DISCField;
            }
            set
            {
                this.iTEM_DISCField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ITEM_DISCSpecified
        {
            get
            {
                return this.iTEM_DISCFieldSpecified;
            }
            set
            {
                this.iTEM_DISCFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short CHK_DISC
        {
            get
            {
                return this.cHK_DISCField;
            }
            set
            {
                this.cHK_DISCField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CHK_DISCSpecified
        {
            get
            {
                return this.cHK_DISCFieldSpecified;
            }
            set
            {
                this.cHK_DISCFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TAX_1
        {
            get
            {
                return this.tAX_1Field;
            }
            set
            {
                this.tAX_1Field = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX_1Specified
        {
            get
            {
                return this.tAX_1FieldSpecified;
            }
            set
            {
                this.tAX_1FieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TAX_2
        {
            get
            {
                return this.tAX_2Field;
            }
            set
            {
                this.tAX_2Field = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX_2Specified
        {
            get
            {
                return this.tAX_2FieldSpecified;
            }
            set
            {
                this.tAX_2FieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TAX_3
        {
            get
            {
                return this.tAX_3Field;
            }
            set
            {
                this.tAX_3Field = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX_3Specified
        {
            get
            {
                return this.tAX_3FieldSpecified;
            }
            set
            {
                this.tAX_3FieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TAX_4
        {
            get
            {
                return this.tAX_4Field;
            }
            set
            {
                this.tAX_4Field = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX_4Specified
        {
            get
            {
                return this.tAX_4FieldSpecified;
            }
            set
            {
                this.tAX_4FieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool PREPARED
        {
            get
            {
                return this.pREPAREDField;
            }
            set
            {
                this.pREPAREDField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PREPAREDSpecified
        {
            get
            {
                return this.pREPAREDFieldSpecified;
            }
            set
            {
                this.pREPAREDFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double SCREEN_NUM
        {
            get
            {
                return this.sCREEN_NUMField;
            }
            set
            {
                this.sCREEN_NUMField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool SCREEN_NUMSpecified
        {
            get
            {
                return this.sCREEN_NUMFieldSpecified;
            }
            set
            {
                this.sCREEN_NUMFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DISC_CODE
        {
            get
            {
                return this.dISC_CODEField;
            }
            set
            {
                this.dISC_CODEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DISC_NAME
        {
            get
            {
                return this.dISC_NAMEField;
            }
            set
            {
                this.dISC_NAMEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ITEM_DISC_CODE
        {
            get
            {
                return this.iTEM_DISC_CODEField;
            }
            set
            {
                this.iTEM_DISC_CODEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ITEM_DISC_NAME
        {
            get
            {
                return this.iTEM_DISC_NAMEField;
            }
            set
            {
                this.iTEM_DISC_NAMEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CHK_DISC_CODE
        {
            get
            {
                return this.cHK_DISC_CODEField;
            }
            set
            {
                this.cHK_DISC_CODEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CHK_DISC_NAME
        {
            get
            {
                return this.cHK_DISC_NAMEField;
            }
            set
            {
                this.cHK_DISC_NAMEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DELETION_CODE
        {
            get
            {
                return this.dELETION_CODEField;
            }
            set
            {
                this.dELETION_CODEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DELETION_NAME
        {
            get
            {
                return this.dELETION_NAMEField;
            }
            set
            {
                this.dELETION_NAMEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Options", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateTransactCheckMainitemOptions[] Options
        {
            get
            {
                return this.optionsField;
            }
            set
            {
                this.optionsField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Itemdisc", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateTransactCheckMainitemItemdisc[] Itemdisc
        {
            get
            {
                return this.itemdiscField;
            }
            set
            {
                this.itemdiscField = value;
            }
        }
    }
}
