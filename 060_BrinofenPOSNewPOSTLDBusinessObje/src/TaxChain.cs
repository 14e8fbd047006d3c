using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common;
using System.Diagnostics;
using System.CodeDom.Compiler;
using System.ComponentModel;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
  [GeneratedCodeAttribute("xsd", "4.6.1055.0")]
  [SerializableAttribute()]
  [DebuggerStepThroughAttribute()]
  [DesignerCategoryAttribute("code")]
  public class TaxChain
  {
    private string idField;

    private string nameField;

    private decimal rateField;

    private decimal baseAmountField;

    private decimal amountField;

    private decimal bPBaseAmountField;

    private bool bPBaseAmountFieldSpecified;

    private decimal bPAmountField;

    private bool bPAmountFieldSpecified;

    private decimal bDBaseAmountField;

    private bool bDBaseAmountFieldSpecified;

    private decimal bDAmountField;

    private bool bDAmountFieldSpecified;

    private string taxChainIdField;

    private string calculationSequenceField;

    public int SequenceNo { get; set; }

    public List<Sales> ToSalesMain(TldCheck checkInfo)
    {
      var listSales = new List<Sales>();

      listSales.Add(new Sales(
                        long.MinValue,
                        Sales.GetRecordType<SalesRecordType>(SalesRecordType.FinancialRecord),
                        checkInfo.TransactionId,
                        Sales.GetRecordType<FinancialRecordSubType>(FinancialRecordSubType.SalesTax),
                        checkInfo.EntityId,
                        checkInfo.RegisterId,
                        checkInfo.PollDate,
                        checkInfo.Multiplier,
                        this.amount * (decimal)checkInfo.Multiplier,
                        checkInfo.ClerkId,
                        checkInfo.ClerkName,
                        string.Empty,
                        0,
                        Convert.ToInt64(this.id),
                        this.name,
                        SequenceNo,/*self_change*/0,
                        /*tax_exempt*/0,
                        0,
                        string.Empty,
                        DateTime.Now,
                        Sales.GetRecordType<FinancialRecordSubType>(FinancialRecordSubType.SalesTax),
                        checkInfo.POSTransactionId,
                        checkInfo.TransactionVersion,
                        string.Empty,
                        long.MinValue,
                        checkInfo.BusinessDay,
                        null
                        ));
      return listSales;
    }

    [System.Xml.Serialization.XmlAttributeAttribute()]
    public string id
    {
      get
      {
        return this.idField;
      }
      set
      {
        this.idField = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute()]
    public string name
    {
      get
      {
        return this.nameField;
      }
      set
      {
        this.nameField = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute()]
    public decimal rate
    {
      get
      {
        return this.rateField;
      }
      set
      {
        this.rateField = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute()]
    public decimal baseAmount
    {
      get
      {
        return this.baseAmountField;
      }
      set
      {
        this.baseAmountField = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute()]
    public decimal amount
    {
      get
      {
        return this.amountField;
      }
      set
      {
        this.amountField = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute()]
    public decimal BPBaseAmount
    {
      get
      {
        return this.bPBaseAmountField;
      }
      set
      {
        this.bPBaseAmountField = value;
      }
    }

    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool BPBaseAmountSpecified
    {
      get
      {
        return this.bPBaseAmountFieldSpecified;
      }
      set
      {
        this.bPBaseAmountFieldSpecified = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute()]
    public decimal BPAmount
    {
      get
      {
        return this.bPAmountField;
      }
      set
      {
        this.bPAmountField = value;
      }
    }

    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool BPAmountSpecified
    {
      get
      {
        return this.bPAmountFieldSpecified;
      }
      set
      {
        this.bPAmountFieldSpecified = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute()]
    public decimal BDBaseAmount
    {
      get
      {
        return this.bDBaseAmountField;
      }
      set
      {
        this.bDBaseAmountField = value;
      }
    }

    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool BDBaseAmountSpecified
    {
      get
      {
        return this.bDBaseAmountFieldSpecified;
      }
      set
      {
        this.bDBaseAmountFieldSpecified = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute()]
    public decimal BDAmount
    {
      get
      {
        return this.bDAmountField;
      }
      set
      {
        this.bDAmountField = value;
      }
    }

    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool BDAmountSpecified
    {
      get
      {
        return this.bDAmountFieldSpecified;
      }
      set
      {
        this.bDAmountFieldSpecified = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute()]
    public string taxChainId
    {
      get
      {
        return this.taxChainIdField;
      }
      set
      {
        this.taxChainIdField = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute(DataType = "integer")]
    public string calculationSequence
    {
      get
      {
        return this.calculationSequenceField;
      }
      set
      {
        this.calculationSequenceField = value;
      }
    }
  }
}
