/*
 * Turns a register or business-day event into a pair of sales rows. The constructor derives the
 * transaction id from the event's numeric value, the register and the poll date, then maps the
 * event to a control sub-type. ToSalesMain emits a Transaction row and a ControlRecord row sharing
 * that id, with no clerk attached.
 */
using System;
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
  public class TldRegister
  {
    private int _registerId;
    private string _pollDate;
    private string _recordSubType;
    private long _transactionId;
    private decimal _pollAmount;
    private long _pluCodeId = long.MinValue;
    private string _pluCode = string.Empty;

    public TldRegister(int registerId, string pollDate, string registerName, TldEvent tldEvent, decimal pollAmount)
    {
      _registerId = registerId;
      _pollDate = pollDate;
      _pollAmount = pollAmount;
      // Computed before the switch, so every event, including those that fall to Other, gets an id
      // from its own enum value.
      _transactionId = NewPOSTLD.GenerateTransactionId((int)tldEvent, registerId, _pollDate);

      switch (tldEvent)
      {
        case TldEvent.CodeRegister:
          {
            _recordSubType = Sales.GetRecordType(ControlRecordSubType.CashierClosed);

            //Reassign
            _pluCodeId = registerId;
            _pluCode = registerName;
            break;
          }
        case TldEvent.DayOpen:
          {
            _recordSubType = Sales.GetRecordType(ControlRecordSubType.DayOpeningRecord);
            break;
          }
        case TldEvent.DayClose:
          {
            _recordSubType = Sales.GetRecordType(ControlRecordSubType.DayClosingRecord);
            break;
          }
        case TldEvent.RegisterDayClose:
          {
            _recordSubType = Sales.GetRecordType(ControlRecordSubType.RegisterDayClosingRecord);
            break;
          }
        case TldEvent.RegisterClose:
          {
            _recordSubType = Sales.GetRecordType(ControlRecordSubType.RegisterClosingRecord);
            break;
          }
        case TldEvent.OpeningForeverRead:
          {
            _recordSubType = Sales.GetRecordType(ControlRecordSubType.OpeningForeverRead);
            break;
          }
        case TldEvent.RegisterDetached:
            {
              _recordSubType = "RegisterDetached";
              break;
            }
        case TldEvent.UpdateCustomCounter:
          {
            // For this event the caller's registerName text becomes the sub-type unchanged.
            _recordSubType = registerName;
            break;
          }
        default: _recordSubType = Sales.GetRecordType(ControlRecordSubType.Other); break;
      }
    }

    public List<Sales> ToSalesMain(int entityId, DateTime businessday)
    {
      // The poll date must match yyyyMMddHHmmss exactly, otherwise ParseExact throws.
      var businessDate = DateTime.ParseExact(this._pollDate, "yyyyMMddHHmmss", System.Globalization.CultureInfo.InvariantCulture).ToString("yyyy-MM-dd HH:mm:ss");

      // Clerk id int.MinValue and an empty clerk name are passed for both rows, and both have
      // quantity 0. Only the control row carries the poll amount and the plu id and code, which
      // stay long.MinValue and empty unless the event was CodeRegister.
      var listSales = new List<Sales>()
            {
              new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Transaction), this._transactionId, 
                this._recordSubType, entityId, this._registerId, businessDate, 
                0, 0m, int.MinValue, string.Empty, string.Empty, 0, long.MinValue,
                string.Empty, 0, /*self_change*/0, /*tax_exempt*/0, 0, string.Empty, DateTime.Now, 
                this._recordSubType, this._transactionId, /*OrderingType*/0, string.Empty, long.MinValue, 
                businessday, null ),
              new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.ControlRecord), this._transactionId, 
                this._recordSubType, entityId, this._registerId, businessDate, 
                0, this._pollAmount, int.MinValue, string.Empty, string.Empty, 0, this._pluCodeId,
                this._pluCode, 1, /*self_change*/0, /*tax_exempt*/0, 0, string.Empty, DateTime.Now, 
                this._recordSubType, this._transactionId, /*OrderingType*/0, string.Empty, long.MinValue,
                businessday, null )
            };
      return listSales;
    }
  }
}
