using Brinofen.BusinessObjects.LiveLink;
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
  using System.Diagnostics;
  using System.CodeDom.Compiler;
  using System.ComponentModel;

  [GeneratedCodeAttribute("xsd", "4.6.1055.0")]
  [SerializableAttribute()]
  [DebuggerStepThroughAttribute()]
  [DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
  public class OrderReduction
  {
    private string qtyField;

    private string afterTotalField;

    private string beforeTotalField;

    private decimal amountField;

    private decimal amountAfterTotalField;

    private decimal amountBeforeTotalField;

    public int SequenceNo { get; set; }

    public List<Sales> ToSalesMain(TldCheck checkInfo)
    {
      var listSales = new List<Sales>();

      var quantityBeforeInt = Convert.ToDouble(this.BeforeTotal);
      if (quantityBeforeInt != 0)
      {
        listSales.Add(new Sales(
                        long.MinValue,
                        Sales.GetRecordType<SalesRecordType>(SalesRecordType.DiscountRecord),
                        checkInfo.TransactionId,
                        Sales.GetRecordType<FinancialRecordSubType>(FinancialRecordSubType.OrderRecallBefore),
                        checkInfo.EntityId,
                        checkInfo.RegisterId,
                        checkInfo.PollDate,
                        quantityBeforeInt * checkInfo.Multiplier,
                        this.AmountBeforeTotal * (decimal)checkInfo.Multiplier,
                        checkInfo.ClerkId,
                        checkInfo.ClerkName,
                        string.Empty,
                        0,
                        0,
                        string.Empty,
                        SequenceNo,/*self_change*/0,
                        /*tax_exempt*/0,
                        0,
                        string.Empty,
                        DateTime.Now,
                        Sales.GetRecordType<FinancialRecordSubType>(FinancialRecordSubType.OrderRecallBefore),
                        checkInfo.POSTransactionId,
                        checkInfo.TransactionVersion,
                        string.Empty,
                        long.MinValue,
                        checkInfo.BusinessDay,
                        null
                        ));
      }

      var quantityAfterInt = Convert.ToDouble(this.AfterTotal);
      if (quantityAfterInt != 0 && this.AmountAfterTotal != 0)
      {
        listSales.Add(new Sales(
                       long.MinValue,
                       Sales.GetRecordType<SalesRecordType>(SalesRecordType.DiscountRecord),
                       checkInfo.TransactionId,
                       Sales.GetRecordType<FinancialRecordSubType>(FinancialRecordSubType.OrderRecallAfter),
                       checkInfo.EntityId,
                       checkInfo.RegisterId,
                       checkInfo.PollDate,
                       quantityAfterInt * checkInfo.Multiplier,
                       this.AmountAfterTotal * (decimal)checkInfo.Multiplier,
                       checkInfo.ClerkId,
                       checkInfo.ClerkName,
                       string.Empty,
                       0,
                       0,
                       string.Empty,
                       SequenceNo,/*self_change*/0,
                       /*tax_exempt*/0,
                       0,
                       string.Empty,
                       DateTime.Now,
                       Sales.GetRecordType<FinancialRecordSubType>(FinancialRecordSubType.OrderRecallAfter),
                       checkInfo.POSTransactionId,
                       checkInfo.TransactionVersion,
                       string.Empty,
                       long.MinValue,
                       checkInfo.BusinessDay,
                       null
                       ));
      }
      return listSales;
    }

    [System.Xml.Serialization.XmlElementAttribute(DataType = "integer")]
    public string Qty
    {
      get
      {
        return this.qtyField;
      }
      set
      {
        this.qtyField = value;
      }
    }

    [System.Xml.Serialization.XmlElementAttribute(DataType = "integer")]
    public string AfterTotal
    {
      get
      {
        return this.afterTotalField;
      }
      set
      {
        this.afterTotalField = value;
      }
    }

    [System.Xml.Serialization.XmlElementAttribute(DataType = "integer")]
    public string BeforeTotal
    {
      get
      {
        return this.beforeTotalField;
      }
      set
      {
        this.beforeTotalField = value;
      }
    }

    public decimal Amount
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

    public decimal AmountAfterTotal
    {
      get
      {
        return this.amountAfterTotalField;
      }
      set
      {
        this.amountAfterTotalField = value;
      }
    }

    public decimal AmountBeforeTotal
    {
      get
      {
        return this.amountBeforeTotalField;
      }
      set
      {
        this.amountBeforeTotalField = value;
      }
    }
  }
}
