/*
 * Converts one shift-state change into sales records that carry the event's initial float amount.
 * The constructor maps the reported POS state to a subtype label and a numeric transaction type,
 * and generates the transaction id right away. ToSalesMain then builds a header and two payment
 * records from these stored values. A Starting Float entry has its timestamp moved forward by a
 * configured number of seconds.
 */
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common;
using System;
using System.Collections.Generic;
using System.Globalization;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects.Custom
{
    public class TldSmState
    {
        int _registerId;
        string _pollDate;
        string _recordSubType;
        long _transactionId;
        int _clerkId;
        string _clerkName;

        decimal _initialFloat;

        /// <summary>
        /// eventSmState is dereferenced immediately, so it must not be null. The transaction id is
        /// fixed here, before ToSalesMain is called.
        /// </summary>
        public TldSmState(int registerId,
                    string pollDate,
                    EventTRX_SetSMState eventSmState,
                    EventTRX_SetSMStatePOSState posState,
                    int clerkId, string clerkName)            
        {
            _registerId = registerId;
            _pollDate = pollDate;
            _initialFloat = eventSmState.InitialFloat;
            _clerkId = clerkId;
            _clerkName = clerkName;

            int transactionType = 0;

            // Only the two operator states get their own label. TransactionProcessing and every
            // other value fall through to the NoSale label and type 17.
            switch (posState)
            {
                case EventTRX_SetSMStatePOSState.OperatorLogging:
                    _recordSubType = "Closing Float";
                    transactionType = 16;
                    break;
                case EventTRX_SetSMStatePOSState.OperatorLogged:
                    _recordSubType = "Starting Float";
                    transactionType = 15;
                    break;
                case EventTRX_SetSMStatePOSState.TransactionProcessing:
                default:
                    _recordSubType = "NoSale";
                    transactionType = 17;
                    break;
            }

            _transactionId = NewPOSTLD.GenerateTransactionId(transactionType, registerId, pollDate);
        }                
        
        public List<Sales> ToSalesMain(int entityId, DateTime businessDay)
        {
            var pollTimeObj = DateTime.ParseExact(_pollDate, "yyyyMMddHHmmss", CultureInfo.InvariantCulture);

            // The check compares strings, so only the OperatorLogged state is shifted.
            if (_recordSubType == "Starting Float")
            {
                // only have starting float change timestamp
                var numSecondShouldForward = NewPOSTLDConfiguration.NewPOSTLDNumSecondsToAddToStartingFloat;
                // For example, with 5 configured seconds, a poll time of 10:15:00 becomes
                // 10:15:05. A negative setting moves the time backwards.
                pollTimeObj = pollTimeObj.AddSeconds(numSecondShouldForward);                
            }

            String pollTime = pollTimeObj.ToString("yyyy-MM-dd HH:mm:ss");

            // Builds three records that share one transaction id. The third payment is always
            // labelled "Closing Float" in the subtype position, whatever the state, while its
            // reference subtype stays _recordSubType. Both payments carry _initialFloat.
            List<Sales> records = new List<Sales>
            {
                //header
                new Sales(
                    long.MinValue,
                    Brinofen.BusinessObjects.LiveLink.Sales.GetRecordType<SalesRecordType>(SalesRecordType.Header), //order header
                    _transactionId, _recordSubType, entityId, _registerId, pollTime, 0,0, _clerkId, _clerkName, string.Empty, 0, long.MinValue, string.Empty, 0, 0, 0, 0, string.Empty, DateTime.Now,
                    _recordSubType, _transactionId, 0, string.Empty, long.MinValue, businessDay), //original/reference
                                        
                new Sales(
                    long.MinValue,
                    Brinofen.BusinessObjects.LiveLink.Sales.GetRecordType<SalesRecordType>(SalesRecordType.Payment), //order tender
                    _transactionId, _recordSubType, entityId, _registerId, pollTime, 1, _initialFloat, _clerkId, _clerkName, string.Empty, 0, long.MinValue, string.Empty, 1, 
                    0, 0, 0, string.Empty, DateTime.Now, _recordSubType, _transactionId, 0, string.Empty, long.MinValue, businessDay),
                
                //Closing Float
                new Sales(
                    long.MinValue,
                    Brinofen.BusinessObjects.LiveLink.Sales.GetRecordType<SalesRecordType>(SalesRecordType.Payment), //order tender
                    _transactionId, "Closing Float", entityId, _registerId, pollTime, 1, _initialFloat, _clerkId, _clerkName, string.Empty, 0, long.MinValue, string.Empty, 1,
                    0, 0, 0, string.Empty, DateTime.Now, _recordSubType, _transactionId, 0, string.Empty, long.MinValue, businessDay)
            };

            return records;
        }
    }
}
