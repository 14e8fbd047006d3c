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
  [XmlType(AnonymousType = true)]
  public class ItemPromo :Promo
  {
    public long ParentId { get; set; }

    public double PromoQty { get; set; }

    public decimal PromoAmount { get; set; }

    public int SequenceNo { get; set; }

    public decimal ItemTax { get; set; }

    public string AdditionalData2 { get; set; }

    public string AdditionalData3 { get; set; }

    private int ApplyTax
    {
      get
      {
        return this.ItemTax > 0 ? 1 : 0;
      }
    }

    public List<Sales> ToSalesMain(TldCheck checkInfo)
    {
      var listSales = new List<Sales>()
            {
              new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.DiscountRecord), checkInfo.TransactionId,
               Sales.GetRecordType<FinancialRecordSubType>(FinancialRecordSubType.Discount), checkInfo.EntityId, checkInfo.RegisterId, checkInfo.PollDate,
                (NewPOSTLDConfiguration.NewPOSTLDGetPromoQtyFromPromo ? Convert.ToDouble(this.qty) : this.PromoQty) * checkInfo.Multiplier, 
                this.PromoAmount * (decimal)checkInfo.Multiplier, checkInfo.ClerkId, checkInfo.ClerkName, string.Empty, 0, Convert.ToInt64(this.id),
                this.name,
                this.SequenceNo, /*self_change*/0, this.ApplyTax, this.ItemTax * (decimal)checkInfo.Multiplier, this.AdditionalData3,
                DateTime.Now, this.AdditionalData2, checkInfo.POSTransactionId, checkInfo.TransactionVersion,
                string.Empty, this.ParentId,
                checkInfo.BusinessDay,
                null
              )
            };

      return listSales;
    }

  }
}
