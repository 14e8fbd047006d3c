/*
 * Turns a register transfer event (a skim, a transfer in or out, or other receipts or payments)
 * into a pair of sales rows for one register. The constructor copies the event's amount, tender
 * and types, picks the record sub-type from the operation type and derives the transaction id. For
 * other payments it may relabel the sub-type from the configured payment mapping. Callers can
 * check AllowInsert to drop non-top-up other payments in top-up mode, and ToSalesMain emits a
 * header row and a control row that share the id.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
  public class TldDrawer
  {
    private int _registerId;
    private string _pollDate;
    private string _recordSubType;
    private long _transactionId;
    private int _clerkId;
    private string _clerkName;
    private decimal _pollAmount;
    private string _tenderID;
    /// <summary>
    /// Tender id to sub-type table, filled only by PreparePaymentTypeMappings, so it stays null
    /// unless an other-payment event reached the parsing step.
    /// </summary>
    private Dictionary<string, string> _paymentTypeMappings;

    private EventTRX_RegTransferOperType _operType;
    private EventTRX_RegTransferTransferType _transferType;

    public TldDrawer(int registerId, string pollDate, EventTRX_RegTransfer regTransfer, int clerkId, string clerkName)
    {
      _registerId = registerId;
      _pollDate = pollDate;
      _clerkId = clerkId;
      _clerkName = clerkName;
      _pollAmount = regTransfer.Amount;
      _tenderID = regTransfer.TenderID;
      
      _transferType = regTransfer.TransferType;
      _operType = regTransfer.OperType;

      // Stays 0 for operation types the switch does not list, which get the NoSale sub-type; the
      // value only feeds GenerateTransactionId together with the register and poll date.
      int event_id = default(int);

      switch (regTransfer.OperType)
      {
        case EventTRX_RegTransferOperType.SKIM:
          {
            _recordSubType = Sales.GetRecordType(FinancialRecordSubType.SkimRemovalReceipts);
            event_id = 6;
          }
          break;
        case EventTRX_RegTransferOperType.TRANSFER_IN:
          {
            _recordSubType = Sales.GetRecordType(FinancialRecordSubType.TransferIn);
            event_id = 7;
          }
          break;
        case EventTRX_RegTransferOperType.TRANSFER_OUT:
          {
            _recordSubType = Sales.GetRecordType(FinancialRecordSubType.TransferOut);
            event_id = 8;
          }
          break;
        case EventTRX_RegTransferOperType.OTHER_RECEIPTS:
          {
            _recordSubType = "OtherReceipts";
            event_id = 13;
            break;
          }
        case EventTRX_RegTransferOperType.OTHER_PAYMENTS:
          {
            _recordSubType = "OtherPayments";
            event_id = 14;
            // Runs after the OtherPayments label is set, so every early return in the override
            // leaves that label in place.
            OverrideOtherPaymentWithMapping();
            break;
          }
        default: _recordSubType = "NoSale"; break;
      }
      _transactionId = NewPOSTLD.GenerateTransactionId(event_id, registerId, _pollDate);
    }

    private void OverrideOtherPaymentWithMapping()
    {
      if (String.IsNullOrEmpty(LiveLinkConfiguration.NewPOSOtherPaymentMapping))
      {
        return;
      }

      var paymentTypeMappingsConfig = LiveLinkConfiguration.NewPOSOtherPaymentMapping;
      
      // octopus_topup is seperate from the other types of tender
      if (paymentTypeMappingsConfig == NewPosOtherPaymentType.OctopusTopup)
      {
        // In top-up mode only tender "0" is relabelled; other tenders keep OtherPayments and no
        // mapping text is parsed.
        if (_tenderID == "0")
        {
          _recordSubType = NewPosOtherPaymentType.OctopusTopup;
        }
        return;
      }
      
      PreparePaymentTypeMappings(paymentTypeMappingsConfig);

      if (!_paymentTypeMappings.ContainsKey(_tenderID))
      {
        return;
      }
      _recordSubType = _paymentTypeMappings[_tenderID];
    }

    private void PreparePaymentTypeMappings(string paymentTypeMappingsConfig)
    {
      _paymentTypeMappings = new Dictionary<string, string>();
      // Config is a semicolon list of tender=subtype pairs, e.g. "1=Cash;2=Card" maps 1 to Cash
      // and 2 to Card. Empty segments are dropped, each entry needs an '=', and a repeated tender
      // makes Add throw.
      var mappings = paymentTypeMappingsConfig.Split(new[] { ";" }, StringSplitOptions.RemoveEmptyEntries);
      foreach (var mapping in mappings)
      {
        var paymentTypeMapping = mapping.Split('=');
        _paymentTypeMappings.Add(paymentTypeMapping[0], paymentTypeMapping[1]);
      }
    }
    
    public bool AllowInsert
    {
      get
      {
        if (LiveLinkConfiguration.NewPOSOtherPaymentMapping != NewPosOtherPaymentType.OctopusTopup )
        {
          return true;
        }

        // Only reached in top-up mode: other payments pass only as top-ups, while skims, transfers
        // and other receipts always pass.
        if (_operType == EventTRX_RegTransferOperType.OTHER_PAYMENTS && !IsOctopusTopupPayment)
        {
          return false; 
        }
        
        return true;
      }
    }

    private bool IsOctopusTopupPayment
    {
      get
      {
        if (LiveLinkConfiguration.NewPOSOtherPaymentMapping != NewPosOtherPaymentType.OctopusTopup)
        {
          return false;
        }
        
        // Stricter than the relabel step, which checks only the tender. A tender "0" payment with
        // a transfer type other than NONE gets the top-up sub-type but AllowInsert still refuses
        // it.
        return _tenderID == "0" &&
               _transferType == EventTRX_RegTransferTransferType.NONE &&
               _operType == EventTRX_RegTransferOperType.OTHER_PAYMENTS;
      }
    }

    public List<Sales> ToSalesMain(int entityId, DateTime businessday)
    {
      // _pollDate must match yyyyMMddHHmmss exactly or ParseExact throws; it is rewritten with
      // separators for both rows.
      var businessDate = DateTime.ParseExact(this._pollDate, "yyyyMMddHHmmss", System.Globalization.CultureInfo.InvariantCulture).ToString("yyyy-MM-dd HH:mm:ss");

      // The Transaction row has quantity, amount and sequence 0. The ControlRecord row has
      // quantity 1, the transfer amount and sequence 1, and both reuse _transactionId as the POS
      // transaction id.
      var listSales = new List<Sales>()
            {
              new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Transaction), this._transactionId, 
                this._recordSubType, entityId, this._registerId, businessDate, 
                0, 0m, this._clerkId, this._clerkName, string.Empty, 0, long.MinValue,
                string.Empty, 0, /*self_change*/0, /*tax_exempt*/0, 0, string.Empty, DateTime.Now, 
                this._recordSubType, this._transactionId, /*OrderingType*/0, string.Empty, long.MinValue, 
                businessday, null ),
              new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.ControlRecord), this._transactionId, 
                this._recordSubType, entityId, this._registerId, businessDate, 
                1, this._pollAmount, this._clerkId, this._clerkName, string.Empty, 0, long.MinValue,
                string.Empty, 1, /*self_change*/0, /*tax_exempt*/0, 0, string.Empty, DateTime.Now, 
                this._recordSubType, this._transactionId, /*OrderingType*/0, string.Empty, long.MinValue,
                businessday, null )
            };
      return listSales;
    }
  }

  public class NewPosOtherPaymentType
  {
    public const string OctopusTopup = "OctopusTopup";
  }
}
