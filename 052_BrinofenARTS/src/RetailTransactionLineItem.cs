using System;

using System.Xml.Serialization;

namespace Brinofen.ARTS
{
/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
[System.SerializableAttribute()]
[System.Diagnostics.DebuggerStepThroughAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[XmlInclude(typeof(RetailTransactionSupplementary))]
[System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
public class RetailTransactionLineItem
{
    private ulong sequenceNumberField;

    private System.DateTime beginDateTimeField;

    private bool beginDateTimeFieldSpecified;

    private System.DateTime endDateTimeField;

    private bool endDateTimeFieldSpecified;

    private RetailTransactionApproval[] operatorBypassApprovalField;

    private RetailTransactionModification[] modificationField;

    private string reasonField;

    private object[] itemsField;

    private bool voidFlagField;

    private bool cancelFlagField;

    private bool deleteFlagField;

    private string entryMethodField;

    private string processModeField;

    private string actionField;

    private bool cODFlagField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("SupplementaryRecord", typeof(RetailTransactionSupplementary))]
    public RetailTransactionSupplementary SupplementaryRecord { get; set; }
    

    private string cODVoucherNumberField;

    public RetailTransactionLineItem()
    {
        this.voidFlagField = false;
        this.cancelFlagField = false;
        this.deleteFlagField = false;
        this.entryMethodField = "Scanned";
        this.processModeField = "Normal";
        this.actionField = "Add";
        this.cODFlagField = false;
    }

    /// <remarks/>
    public ulong SequenceNumber
    {
        get
        {
            return this.sequenceNumberField;
        }
        set
        {
            this.sequenceNumberField = value;
        }
    }

    /// <remarks/>
    public System.DateTime BeginDateTime
    {
        get
        {
            return this.beginDateTimeField;
        }
        set
        {
            this.beginDateTimeField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool BeginDateTimeSpecified
    {
        get
        {
            return this.beginDateTimeFieldSpecified;
        }
        set
        {
            this.beginDateTimeFieldSpecified = value;
        }
    }

    /// <remarks/>
    public System.DateTime EndDateTime
    {
        get
        {
            return this.endDateTimeField;
        }
        set
        {
            this.endDateTimeField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool EndDateTimeSpecified
    {
        get
        {
            return this.endDateTimeFieldSpecified;
        }
        set
        {
            this.endDateTimeFieldSpecified = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("OperatorBypassApproval")]
    public RetailTransactionApproval[] OperatorBypassApproval
    {
        get
        {
            return this.operatorBypassApprovalField;
        }
        set
        {
            this.operatorBypassApprovalField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("Modification")]
    public RetailTransactionModification[] Modification
    {
        get
        {
            return this.modificationField;
        }
        set
        {
            this.modificationField = value;
        }
    }

    /// <remarks/>
    public string Reason
    {
        get
        {
            return this.reasonField;
        }
        set
        {
            this.reasonField = value;
        }
    }

    /// <remarks/>
    public string CODVoucherNumber
    {
        get
        {
            return this.cODVoucherNumberField;
        }
        set
        {
            this.cODVoucherNumberField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlAnyElementAttribute()]
    [System.Xml.Serialization.XmlElementAttribute("Deposit", typeof(RetailTransactionDepositType))]
    [System.Xml.Serialization.XmlElementAttribute("Discount", typeof(RetailTransactionDiscount))]
    [System.Xml.Serialization.XmlElementAttribute("GiftCertificate", typeof(RetailTransactionGiftCertificate))]
    [System.Xml.Serialization.XmlElementAttribute("LoyaltyRedemption", typeof(RetailTransactionLoyaltyRedemption))]
    [System.Xml.Serialization.XmlElementAttribute("LoyaltyReward", typeof(RetailTransactionLoyaltyReward))]
    [System.Xml.Serialization.XmlElementAttribute("PaymentOnAccount", typeof(RetailTransactionPaymentOnAccount))]
    [System.Xml.Serialization.XmlElementAttribute("Points", typeof(RetailTransactionPointsType))]
    [System.Xml.Serialization.XmlElementAttribute("RainCheck", typeof(RetailTransactionRainCheck))]
    [System.Xml.Serialization.XmlElementAttribute("RetrospectiveLoyalty", typeof(RetailTransactionRetrospectiveLoyaltyType))]
    [System.Xml.Serialization.XmlElementAttribute("Return", typeof(RetailTransactionReturn))]
    [System.Xml.Serialization.XmlElementAttribute("Rounding", typeof(AmountCommonData))]
    [System.Xml.Serialization.XmlElementAttribute("Sale", typeof(RetailTransactionSale))]
    [System.Xml.Serialization.XmlElementAttribute("SaleForDelivery", typeof(RetailTransactionSaleForDelivery))]
    [System.Xml.Serialization.XmlElementAttribute("SaleForPickup", typeof(RetailTransactionSaleForPickup))]
    [System.Xml.Serialization.XmlElementAttribute("SaleOfGiftCard", typeof(TenderGiftCard))]
    [System.Xml.Serialization.XmlElementAttribute("StoredValueFundSale", typeof(StoredValueFundType))]
    [System.Xml.Serialization.XmlElementAttribute("Tax", typeof(RetailTransactionTax))]
    [System.Xml.Serialization.XmlElementAttribute("Tender", typeof(RetailTransactionTender))]
    [System.Xml.Serialization.XmlElementAttribute("Voids", typeof(RetailTransactionVoid))]
    public object[] Items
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

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute()]
    [System.ComponentModel.DefaultValueAttribute(false)]
    public bool VoidFlag
    {
        get
        {
            return this.voidFlagField;
        }
        set
        {
            this.voidFlagField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute()]
    [System.ComponentModel.DefaultValueAttribute(false)]
    public bool CancelFlag
    {
        get
        {
            return this.cancelFlagField;
        }
        set
        {
            this.cancelFlagField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute()]
    [System.ComponentModel.DefaultValueAttribute(false)]
    public bool DeleteFlag
    {
        get
        {
            return this.deleteFlagField;
        }
        set
        {
            this.deleteFlagField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute()]
    [System.ComponentModel.DefaultValueAttribute("Scanned")]
    public string EntryMethod
    {
        get
        {
            return this.entryMethodField;
        }
        set
        {
            this.entryMethodField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute()]
    [System.ComponentModel.DefaultValueAttribute("Normal")]
    public string ProcessMode
    {
        get
        {
            return this.processModeField;
        }
        set
        {
            this.processModeField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute()]
    [System.ComponentModel.DefaultValueAttribute("Add")]
    public string Action
    {
        get
        {
            return this.actionField;
        }
        set
        {
            this.actionField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute()]
    [System.ComponentModel.DefaultValueAttribute(false)]
    public bool CODFlag
    {
        get
        {
            return this.cODFlagField;
        }
        set
        {
            this.cODFlagField = value;
        }
    }

    private System.Xml.XmlAttribute[] anyAttrField;

    /// <remarks/>
    [System.Xml.Serialization.XmlAnyAttributeAttribute()]
    public System.Xml.XmlAttribute[] AnyAttr
    {
        get
        {
            return this.anyAttrField;
        }
        set
        {
            this.anyAttrField = value;
        }
    }
}
}
