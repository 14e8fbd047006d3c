using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml.Serialization;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    #region Tender

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class Tender
    {
        #region private fields

        private const int ControlInfoTenderKind = 4;

        private const int ChangeKeptTenderKind = 5;

        private string tenderIdField;

        private string tenderKindField;

        private string tenderNameField;

        private decimal tenderQuantityField;

        private bool tenderQuantityFieldSpecified;

        private decimal faceValueField;

        private bool faceValueFieldSpecified;

        private decimal tenderAmountField;

        private string baseActionField;

        private bool persistedField;

        private string cardProviderIDField;

        private string cashlessDataField;

        private TenderTaxOption taxOptionField;

        private bool taxOptionFieldSpecified;

        private TenderSubtotalOption subtotalOptionField;

        private bool subtotalOptionFieldSpecified;

        private string tenderSourceField;

        private string discountDescriptionField;

        private TenderReplacedTender replacedTenderField;

        private string cashlessTransactionIDField;

        private TenderCashlessdataDetails cashlessdataDetailsField;

        private bool foreignCurrencyIndicatorField;

        private bool foreignCurrencyIndicatorFieldSpecified;

        #endregion


        #region public methods

        public decimal TenderActualAmount
        {
            get
            {
                if (TenderKind == ControlInfoTenderKind.ToString())
                {
                    return -1 * TenderAmount;
                }
                return TenderAmount;
            }
        }

        public decimal FaceValueActual
        {
            get
            {
                if (TenderKind == ControlInfoTenderKind.ToString())
                {
                    return -1 * FaceValue;
                }
                return FaceValue;
            }
        }

        public bool IsForeignCurrency
        {
            get
            {
                return FaceValue != TenderAmount;
            }
        }

        public string TenderTypeDescription
        {
            get
            {
                if (TenderKind == ChangeKeptTenderKind.ToString())
                {
                    return TenderName + TenderType.ChangeKept.ToString();
                }
                return TenderName;
            }
        }

        public string TenderDiscountDiscription
        {
            get
            {
                string description = !string.IsNullOrEmpty(DiscountDescription) ? DiscountDescription : TenderName;
                if (string.IsNullOrEmpty(description))
                {
                    description = NewPOSTLDConfiguration.NewPOSTLDDefaultItemDiscountName;
                }
                return description;
            }
        }

        public decimal DiscoundUsedAmount { get; set; }

        public List<Sales> ToSalesMain(TldCheck checkInfo,ref int currentSequenceNumber)
        {
            
            List<Sales> returnSale = new List<Sales>();

            currentSequenceNumber += 1;

            string recordType = Sales.GetRecordType(FinancialRecordSubType.Tend);

            if (NewPOSTLDConfiguration.NewPOSTLDProcessChangeKeptAsControlInfo)
            {
                if (TenderKind == ChangeKeptTenderKind.ToString())
                    recordType = "ChangeKept";
            }

            if (checkInfo.OrderType == OrderType.VoidedOrder)
                recordType = "VoidedOrder" + recordType;

            string otherInfo = TenderName;
            string additionalInfo = string.Empty;

            if (NewPOSTLDConfiguration.NewPOSTLDGetTenderCashlessData)
            {
                otherInfo = string.Empty;
                if (!string.IsNullOrEmpty(CashlessData))
                {
                    string[] cashlessParts = CashlessData.Split(':');
                    if (cashlessParts.Length > 1)
                    {
                        int charactersToSplit = NewPOSTLDConfiguration.NewPOSTLDOtherInfoCharactersToSplit;
                        if (cashlessParts[1].Length > charactersToSplit)
                        {
                            otherInfo = cashlessParts[1].Substring(0, charactersToSplit);
                            additionalInfo = cashlessParts[1].Substring(charactersToSplit);
                        }
                        else
                        {
                            otherInfo = cashlessParts[1];
                        }
                    }
                }
            }

            returnSale.Add(new Sales(
                Int64.MinValue,
                Sales.GetRecordType(SalesRecordType.Financial),
                checkInfo.TransactionId,
                recordType,
                checkInfo.EntityId,
                checkInfo.RegisterId,
                checkInfo.PollDate,
                Convert.ToDouble(TenderQuantity) * checkInfo.Multiplier,
                TenderActualAmount * checkInfo.Multiplier,
                checkInfo.ClerkId,
                checkInfo.ClerkName,
                string.Empty,
                default(Int32),
                Convert.ToInt64(TenderId),
                TenderTypeDescription,
                currentSequenceNumber,
                default(Int32),
                default(Int32),
                default(Decimal),
                additionalInfo,
                DateTime.Now,
                otherInfo,
                checkInfo.POSTransactionId,
                checkInfo.TransactionVersion,
                string.Empty,
                Int64.MinValue,
                checkInfo.BusinessDay,
                null
                ));
                

            if (IsForeignCurrency)                 
            {
                returnSale.Add(new Sales(
                    Int64.MinValue,
                    Sales.GetRecordType(SalesRecordType.Other),
                    checkInfo.TransactionId,
                    "ForeignCurrency",
                    checkInfo.EntityId,
                    checkInfo.RegisterId,
                    checkInfo.PollDate,
                    Convert.ToDouble(TenderQuantity) * checkInfo.Multiplier,
                    FaceValueActual * checkInfo.Multiplier,
                    checkInfo.ClerkId,
                    checkInfo.ClerkName,
                    string.Empty,
                    default(Int32),
                    Convert.ToInt64(TenderId),
                    TenderTypeDescription + "ForeignCurrency",
                    currentSequenceNumber,
                    default(Int32),
                    default(Int32),
                    default(Decimal),
                    string.Empty,
                    DateTime.Now,
                    TenderName,
                    checkInfo.POSTransactionId,
                    checkInfo.TransactionVersion,
                    string.Empty,
                    Int64.MinValue,
                    checkInfo.BusinessDay,
                    null
                    ));            
            }
            return returnSale;
        }
        #endregion
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType = "integer")]
        public string TenderId
        {
            get
            {
                return this.tenderIdField;
            }
            set
            {
                this.tenderIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType = "integer")]
        public string TenderKind
        {
            get
            {
                return this.tenderKindField;
            }
            set
            {
                this.tenderKindField = value;
            }
        }

        /// <remarks/>
        public string TenderName
        {
            get
            {
                return this.tenderNameField;
            }
            set
            {
                this.tenderNameField = value;
            }
        }

        /// <remarks/>
        public decimal TenderQuantity
        {
            get
            {
                return this.tenderQuantityField;
            }
            set
            {
                this.tenderQuantityField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TenderQuantitySpecified
        {
            get
            {
                return this.tenderQuantityFieldSpecified;
            }
            set
            {
                this.tenderQuantityFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal FaceValue
        {
            get
            {
                return this.faceValueField;
            }
            set
            {
                this.faceValueField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool FaceValueSpecified
        {
            get
            {
                return this.faceValueFieldSpecified;
            }
            set
            {
                this.faceValueFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal TenderAmount
        {
            get
            {
                return this.tenderAmountField;
            }
            set
            {
                this.tenderAmountField = value;
            }
        }

        /// <remarks/>
        public string BaseAction
        {
            get
            {
                return this.baseActionField;
            }
            set
            {
                this.baseActionField = value;
            }
        }

        /// <remarks/>
        public bool Persisted
        {
            get
            {
                return this.persistedField;
            }
            set
            {
                this.persistedField = value;
            }
        }

        /// <remarks/>
        public string CardProviderID
        {
            get
            {
                return this.cardProviderIDField;
            }
            set
            {
                this.cardProviderIDField = value;
            }
        }

        /// <remarks/>
        public string CashlessData
        {
            get
            {
                return this.cashlessDataField;
            }
            set
            {
                this.cashlessDataField = value;
            }
        }

        /// <remarks/>
        public TenderTaxOption TaxOption
        {
            get
            {
                return this.taxOptionField;
            }
            set
            {
                this.taxOptionField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TaxOptionSpecified
        {
            get
            {
                return this.taxOptionFieldSpecified;
            }
            set
            {
                this.taxOptionFieldSpecified = value;
            }
        }

        /// <remarks/>
        public TenderSubtotalOption SubtotalOption
        {
            get
            {
                return this.subtotalOptionField;
            }
            set
            {
                this.subtotalOptionField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool SubtotalOptionSpecified
        {
            get
            {
                return this.subtotalOptionFieldSpecified;
            }
            set
            {
                this.subtotalOptionFieldSpecified = value;
            }
        }

        /// <remarks/>
        public string TenderSource
        {
            get
            {
                return this.tenderSourceField;
            }
            set
            {
                this.tenderSourceField = value;
            }
        }

        /// <remarks/>
        public string DiscountDescription
        {
            get
            {
                return this.discountDescriptionField;
            }
            set
            {
                this.discountDescriptionField = value;
            }
        }

        /// <remarks/>
        public TenderReplacedTender ReplacedTender
        {
            get
            {
                return this.replacedTenderField;
            }
            set
            {
                this.replacedTenderField = value;
            }
        }

        /// <remarks/>
        public string CashlessTransactionID
        {
            get
            {
                return this.cashlessTransactionIDField;
            }
            set
            {
                this.cashlessTransactionIDField = value;
            }
        }

        /// <remarks/>
        public TenderCashlessdataDetails CashlessdataDetails
        {
            get
            {
                return this.cashlessdataDetailsField;
            }
            set
            {
                this.cashlessdataDetailsField = value;
            }
        }

        /// <remarks/>
        public bool ForeignCurrencyIndicator
        {
            get
            {
                return this.foreignCurrencyIndicatorField;
            }
            set
            {
                this.foreignCurrencyIndicatorField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ForeignCurrencyIndicatorSpecified
        {
            get
            {
                return this.foreignCurrencyIndicatorFieldSpecified;
            }
            set
            {
                this.foreignCurrencyIndicatorFieldSpecified = value;
            }
        }
    }
    #endregion
    #region TldCheck

    public class TldCheck
    {
        public TldCheck(int entityId, DateTime businessDay, int registerId, int clerkId, string clerkName, long transactionId, long posTransactionId, string pollDate, int transactionVersion, int multiplier, bool isPreviousDayTransaction, OrderType orderType)
        {
            _entityId = entityId;
            _businessday = businessDay;
            _registerId = registerId;
            _clerkId = clerkId;
            _clerkName = clerkName;
            _transactionId = transactionId;
            _posTransactionId = posTransactionId;
            _pollDate = pollDate;
            _transactionVersion = transactionVersion;
            if((multiplier == 1) || (multiplier == -1))
                _multiplier = multiplier;
            _isPreviousDayTransaction = isPreviousDayTransaction;
            _orderType = orderType;
        }

        private int _entityId;

        private DateTime _businessday;

        private int _registerId;

        private int _clerkId;

        private string _clerkName;

        private long _transactionId;

        private long _posTransactionId;

        private string _pollDate;

        private int _transactionVersion;

        private bool _isPreviousDayTransaction;

        private OrderType _orderType;

        private int _multiplier = 1;


        public int EntityId
        {
            get { return _entityId; }
        }

        public DateTime BusinessDay
        {
            get { return _businessday; }
        }

        public int RegisterId
        {
            get { return _registerId; }
        }

        public int ClerkId
        {
            get { return _clerkId; }
        }

        public string ClerkName
        {
            get { return _clerkName; }
        }

        public long TransactionId
        {
            get { return _transactionId; }
        }

        public long POSTransactionId
        {
            get { return _posTransactionId; }
        }

        public string PollDate
        {
            get { return DateTime.ParseExact(_pollDate, "yyyyMMddHHmmss", CultureInfo.InvariantCulture).ToString("yyyy-MM-dd HH:mm:ss"); }
        }

        public int TransactionVersion
        {
            get { return _transactionVersion; }
        }

        public int Multiplier
        {
            get { return _multiplier;}
        }

        public bool IsPreviousDayTransaction
        {
            get { return _isPreviousDayTransaction; }
        }

        public OrderType OrderType
        {
            get { return _orderType; }
        }
    }

    #endregion

}
