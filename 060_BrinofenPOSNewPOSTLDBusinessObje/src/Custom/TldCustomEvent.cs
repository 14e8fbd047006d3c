/*
 * Turns one custom point-of-sale event into sales records, but only when configuration maps the
 * event's code to a processor. Configuration holds pairs in the form "Name=Code;Name=Code". The
 * code on the event's first Info entry picks a pair, and that pair's Name is matched by reflection
 * to a nested processor class with the same type name. The processor splits the '|'-separated
 * event value into a subtype, an amount, a transaction id and three extra text fields, all written
 * straight into this object's fields. If the processor leaves the id at 0, one is generated.
 * AllowInsert reports whether every step succeeded, and ToSalesMain builds a header and a payment
 * record from the stored fields.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common;
using RENVATEC.Utilities;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects.Custom
{
    /// <summary>
    /// All state is set during construction and nothing changes it afterwards, so each instance
    /// describes one event.
    /// </summary>
    public class TldCustomEvent
    {
        /// <summary>
        /// One parsed "Name=Code" pair: Code is compared with the event's first Info code, and Name
        /// is the simple type name the factory searches for.
        /// </summary>
        class CustomEvent
        {
            public string Name { get; set; }
            public string Code { get; set; }
        }

        int _registerId;
        /// <summary>
        /// Expected in yyyyMMddHHmmss form; ToSalesMain parses it exactly and throws
        /// FormatException otherwise.
        /// </summary>
        string _pollDate;
        string _recordSubType;
        /// <summary>
        /// Filled by the processor, or generated by GenerateTransactionIdIfNotExists when the
        /// processor leaves it at 0.
        /// </summary>
        long _transactionId;
        int _clerkId;
        string _clerkName;
        decimal _pollAmount;
        string _tenderID;
        /// <summary>
        /// Passed into the payment record at the argument position ToSalesMain names the initial
        /// float value.
        /// </summary>
        string _additionalInfo;
        /// <summary>
        /// When non-empty, it replaces _recordSubType as the payment record's reference subtype.
        /// </summary>
        string _additionalInfo2;
        string _additionalInfo3;
        /// <summary>
        /// Starts false. It is set by the two validations, cleared when the code is unmapped, and
        /// then overwritten by the processor's result.
        /// </summary>
        bool _isValid;
        /// <summary>
        /// Stays null when the configuration key is absent or empty. ProcessCustomEvent only runs
        /// after this list has been filled with at least one entry.
        /// </summary>
        List<CustomEvent> _eventMappings;
        
        public TldCustomEvent(int registerId, string pollDate, EventEv_Custom customEvent, int clerkId, string clerkName)
        {
            _registerId = registerId;
            _pollDate = pollDate;
            _clerkId = clerkId;
            _clerkName = clerkName;

            // The && short-circuits, so the event itself is inspected only after mappings exist.
            // HasCustomEventsConfigured must run first because it fills _eventMappings, which the
            // lookup depends on.
            _isValid = HasCustomEventsConfigured() && HasCustomEventData(customEvent);

            // Only proceed to process custom event data if it has passed all validations.
            if (_isValid)
            {
                ProcessCustomEvent(customEvent);
            }
        }
        #region events none exception Validations
        /// <summary>
        /// Returns false when the key is missing, the value is empty, or no pair is well formed.
        /// For example, "OctopusTopup=OCT;junk" gives one mapping and returns true.
        /// </summary>
        private bool HasCustomEventsConfigured()
        {
            string eventMappings = NewPosCustomEventMapping;

            if (!NewPosCustomEventMappingsExists || string.IsNullOrEmpty(eventMappings))
                return false;

            _eventMappings = AddEventMappingsFromConfigSettings(eventMappings);
            return _eventMappings.Count > 0;
        }

        /// <summary>
        /// Only the first Info element is read later, so a non-empty array is all that is required
        /// here.
        /// </summary>
        private bool HasCustomEventData(EventEv_Custom customEvent)
        {
            if (customEvent == null || customEvent.Info == null || customEvent.Info.Length <= 0)
                return false;

            return true;
        }
        #endregion

        #region Virtual methods to be patched for testable assemblies
        /// <summary>
        /// The configuration reads are virtual so a subclass can supply mapping text without
        /// reading real configuration.
        /// </summary>
        protected virtual bool NewPosCustomEventMappingsExists
        {
            get { return LiveLinkConfiguration.NewPOSCustomEventMappings_KeyExists; }
        }

        protected virtual string NewPosCustomEventMapping
        {
            get { return LiveLinkConfiguration.NewPOSCustomEventMappings; }
        }
        #endregion

        #region Events Code and Name Mapping
        /// <summary>
        /// Splits on ';' and then on '='. Entries without exactly one '=' or with an empty side are
        /// dropped silently. For example, "A=X;=Y;B=C=D;E=Z" yields two mappings, A/X and E/Z.
        /// Duplicates are kept as they are.
        /// </summary>
        private List<CustomEvent> AddEventMappingsFromConfigSettings(string eventMappings) 
        {
            var eventMappingList = new List<CustomEvent>();

            if (string.IsNullOrEmpty(eventMappings))
                return eventMappingList;

            var eventCodeMappingsArray = eventMappings.Split(';');

            foreach (var eventCodeName in eventCodeMappingsArray)
            {
                var splittedCodeEventKeyValue = eventCodeName.Split('=');

                if (splittedCodeEventKeyValue.Length == 2 && !(string.IsNullOrEmpty(splittedCodeEventKeyValue[0]) || string.IsNullOrEmpty(splittedCodeEventKeyValue[1])))
                {
                    eventMappingList.Add(new CustomEvent { Name = splittedCodeEventKeyValue[0], Code = splittedCodeEventKeyValue[1] });
                }
            }

            return eventMappingList;
        }
        #endregion

        #region Events operations processor
        /// <summary>
        /// Uses an exact, case-sensitive code comparison. With duplicate codes, the earliest
        /// configured pair wins. A miss clears _isValid, so AllowInsert returns false.
        /// </summary>
        private bool IsCurrentEventMapped(EventEv_Custom customEvent, out CustomEvent mapping)
        {
            string eventCode = customEvent.Info[0].code;                
            mapping = _eventMappings.FirstOrDefault(x => x.Code == eventCode);

            if (mapping!= null)
                return true;
            
            _isValid = false;
            return false;
        }

        private string GetCurrentEventType(EventEv_Custom customEvent)
        {
            return customEvent.Info[0].code;
        }

        private string GetCurrentEventData(EventEv_Custom customEvent)
        {
            return customEvent.Info[0].value;
        }

        /// <summary>
        /// The processing steps run in order: mapping lookup, processor selection by name, and
        /// parsing. Transaction id generation follows only when a processor was found.
        /// </summary>
        private void ProcessCustomEvent(EventEv_Custom customEvent)
        {
            CustomEvent mappedEvent = null;

            if (!IsCurrentEventMapped(customEvent, out mappedEvent))
                return;

            ICustomEvent selected = CustomEventFactory.GetEventProcessor(mappedEvent.Name);
            string enventType = GetCurrentEventType(customEvent);
            string eventData = GetCurrentEventData(customEvent);

            if (selected != null)
            {
                // The out arguments write directly into the fields, and the processor's return
                // value replaces _isValid.
                _isValid = selected.ProcessEventData(enventType, eventData, out _recordSubType, out _pollAmount, out _transactionId, out _additionalInfo, out _additionalInfo2, out _additionalInfo3);
                GenerateTransactionIdIfNotExists();
            }
                
        }

        /// <summary>
        /// Generates an id only after successful processing when the id is still 0. OctopusTopup
        /// keeps a parsed id such as 777. The other processors always leave 0 and so always get a
        /// generated id. A failed OctopusTopup parse skips generation because _isValid is false.
        /// </summary>
        private void GenerateTransactionIdIfNotExists()
        {
            // case - if TransactionID has not happen in custom event data - generate transaction ID
            if (!_isValid || _transactionId != 0)
                return;

            int generationType = 18;

            _transactionId = NewPOSTLD.GenerateTransactionId(generationType, _registerId, _pollDate);

        }
        #endregion

        #region non-strategy specific models/checks
        public bool AllowInsert
        {
            get { return _isValid; }
        }       

        /// <summary>
        /// Reformats the poll date, for example "yyyyMMddHHmmss" becomes "yyyy-MM-dd HH:mm:ss".
        /// Returns exactly two records that share _transactionId: a header with a zero amount and a
        /// payment carrying _pollAmount.
        /// </summary>
        public List<Sales> ToSalesMain(int entityId, DateTime businessday)
        {
            String pollTime = DateTime.ParseExact(_pollDate, "yyyyMMddHHmmss", CultureInfo.InvariantCulture).ToString("yyyy-MM-dd HH:mm:ss");
            string InitialFloatValue = _additionalInfo;
            
            // The header always uses _recordSubType, while the payment's reference subtype prefers
            // _additionalInfo2 when it is set.
            var recordSubType = string.IsNullOrEmpty(_additionalInfo2) ? _recordSubType : _additionalInfo2;
            var otherInfo = _additionalInfo3;            

            List<Sales> records = new List<Sales>
            {
                //header
                new Sales(
                    long.MinValue,
                    Brinofen.BusinessObjects.LiveLink.Sales.GetRecordType<SalesRecordType>(SalesRecordType.Header), //order header
                    _transactionId, _recordSubType, entityId, _registerId, pollTime, 0,0, _clerkId, _clerkName, string.Empty, 0, long.MinValue, string.Empty, 0, 0, 0, 0, string.Empty, DateTime.Now,
                    _recordSubType, _transactionId, 0, string.Empty, long.MinValue, businessday), //original/reference
                                        
                //Custom Event
                new Sales(
                    long.MinValue,
                    Brinofen.BusinessObjects.LiveLink.Sales.GetRecordType<SalesRecordType>(SalesRecordType.Payment), //order tender
                    _transactionId, _recordSubType, entityId, _registerId, pollTime, 1, _pollAmount, _clerkId, _clerkName, string.Empty, 0, long.MinValue, InitialFloatValue, 1,
                    0, 0, 0, otherInfo, DateTime.Now, recordSubType, _transactionId, 0, string.Empty, long.MinValue, businessday)
            };
            
            return records;
        }
        #endregion

        /// <summary>
        /// Each implementation assigns every out value before returning and reports parsing success
        /// through the return value.
        /// </summary>
        protected interface ICustomEvent
        {
            bool ProcessEventData(string enventType, string eventData, out string recordSubType, out decimal amount, out long tranactionId, out string additionalData, out string additionalData2, out string additionalData3);
        }

        protected static class CustomEventFactory
        {
            public static ICustomEvent GetEventProcessor(string customEventName)
            {
                if (string.IsNullOrEmpty(customEventName))
                   return null;

                // Searches every type in the executing assembly by simple name. SingleOrDefault
                // throws if two types share that name. The cast throws if the type found does not
                // implement ICustomEvent, and creation needs a parameterless constructor.
                Type selected = Assembly.GetExecutingAssembly().GetTypes().SingleOrDefault(t => t.Name == customEventName);
                
                return selected != null ? (ICustomEvent)Activator.CreateInstance(selected) : null;
            }
        }

        /// <summary>
        /// Expects exactly three '|' fields: an amount in hundredths, a text value and a
        /// transaction id. For example, "1050|ABC|777" gives amount 10.50, additionalData "ABC" and
        /// transactionId 777.
        /// </summary>
        protected class OctopusTopup : ICustomEvent
        {
            public bool ProcessEventData(string enventType, string eventData, out string recordSubType, out decimal amount, out long transactionId, out string additionalData, out string additionalData2, out string additionalData3)
            {
                bool status = true;                
                recordSubType = string.Empty;
                amount = decimal.Zero;
                transactionId = 0;
                additionalData = string.Empty;                
                additionalData2 = string.Empty;
                additionalData3 = string.Empty;
                var eventDataArr = eventData.Split('|');

                if (eventDataArr.Length != 3)
                    return false;

                // With &=, one failed parse makes the result false while the remaining fields are
                // still filled. A failed TryParse leaves its value at 0.
                status &= decimal.TryParse(eventDataArr[0], out amount);
                status &= long.TryParse(eventDataArr[2], out transactionId);
                recordSubType = "OctopusTopup";
                additionalData = eventDataArr[1];
                // The raw amount is in hundredths, so 1050 becomes 10.50.
                amount = amount / 100;
                // Keeps the whole raw value, with each '|' replaced by the configured delimiter.
                additionalData2 = eventData.Replace("|", NewPOSTLDConfiguration.NewPOSTLDOtherInfoDelimiterCharacter);

                return status;
            }
        }

        protected class OtherTopup : ICustomEvent
        {
            /// <summary>
            /// The pattern is greedy, so it removes everything from the first '[' to the last ']'.
            /// For example, "PAY[1]X[2]" becomes "PAY".
            /// </summary>
            private string StripBrackets(string payIdWithBrackets)
            {
                return System.Text.RegularExpressions.Regex.Replace(payIdWithBrackets, @"(\[.*\])", string.Empty);
            }
            /// <summary>
            /// Expects exactly four '|' fields. For "A|PAY[9]|B|250", the subtype is "PAY", the
            /// amount is 2.50, and additionalData is "A" and "B" joined by the configured
            /// delimiter. The transaction id stays 0.
            /// </summary>
            public bool ProcessEventData(string enventType, string eventData, out string recordSubType, out decimal amount, out long transactionId, out string additionalData, out string additionalData2, out string additionalData3)
            {
                bool status = true;
                recordSubType = string.Empty;
                amount = decimal.Zero;
                transactionId = 0;
                additionalData = string.Empty;
                additionalData2 = string.Empty;
                additionalData3 = string.Empty;
                var eventDataArr = eventData.Split('|');

                if (eventDataArr.Length != 4)
                    return false;

                recordSubType = StripBrackets(eventDataArr[1]);
                status &= decimal.TryParse(eventDataArr[3], out amount);
                additionalData = string.Format("{0}|{1}", eventDataArr[0], eventDataArr[2]).Replace("|", NewPOSTLDConfiguration.NewPOSTLDOtherInfoDelimiterCharacter);
                amount = amount / 100;
                additionalData2 = eventData.Replace("|", NewPOSTLDConfiguration.NewPOSTLDOtherInfoDelimiterCharacter);

                return status;
            }
           
        }

        protected class McardReload : ICustomEvent
        {
            /// <summary>
            /// Needs at least 10 '|' fields, and any extra fields are ignored. The amount comes
            /// from field 5 and is used unscaled. The subtype is "McardReload_" followed by field
            /// 0. The extra fields are field 1 with trailing whitespace trimmed, field 2 and field
            /// 9.
            /// </summary>
            public bool ProcessEventData(string enventType, string eventData, out string recordSubType, out decimal amount, out long transactionId, out string additionalData, out string additionalData2, out string additionalData3)
            {
                
                bool status = true;
                recordSubType = string.Empty;
                amount = decimal.Zero;
                transactionId = 0;
                additionalData = string.Empty;                
                additionalData2 = string.Empty;
                additionalData3 = string.Empty;
                var eventDataArr = eventData.Split('|');

                if (eventDataArr.Length < 10)
                {   
                    // Logs the whole raw value before rejecting it, so the failing input can be
                    // traced.
                    MxLogger.LogError(MxLogger.LogCategory.Cvfd, "McardReload Data Invalid : [{0}].", eventData);
                    return false;
                }

                status &= decimal.TryParse(eventDataArr[5], out amount);
                recordSubType = string.Concat("McardReload_", eventDataArr[0]);
                additionalData = eventDataArr[1].TrimEnd();
                additionalData2 = eventDataArr[2];
                additionalData3 = eventDataArr[9];

                return status;
            }
        }

        protected class ESVCReload : ICustomEvent
        {
            /// <summary>
            /// Needs at least 7 '|' fields. The amount comes from field 4, unscaled, and the
            /// subtype is "ESVCReload_" followed by field 0. For field 2 "c0,c1,c2,c3 ", the result
            /// is additionalData "c0", additionalData2 "c3" and additionalData3 "c1".
            /// </summary>
            public bool ProcessEventData(string enventType, string eventData, out string recordSubType, out decimal amount, out long transactionId, out string additionalData, out string additionalData2, out string additionalData3)
            {
                
                bool status = true;
                recordSubType = string.Empty;
                amount = decimal.Zero;
                transactionId = 0;
                additionalData = string.Empty;                
                additionalData2 = string.Empty;
                additionalData3 = string.Empty;
                var eventDataArr = eventData.Split('|');

                if (eventDataArr.Length < 7)
                {
                    MxLogger.LogError(MxLogger.LogCategory.Cvfd, "ESVCReload Data Invalid : [{0}].", eventData);
                    return false;
                }

                status &= decimal.TryParse(eventDataArr[4], out amount);
                recordSubType = string.Concat("ESVCReload_", eventDataArr[0]);
                // The third field must hold at least four comma-separated parts; fewer returns
                // false.
                var cardData = eventDataArr[2].Split(',');
                if (cardData.Length < 4)
                {
                    MxLogger.LogError(MxLogger.LogCategory.Cvfd, "ESVCReload Data Invalid : [{0}].", eventData);
                    return false;
                }
                additionalData = cardData[0];
                additionalData2 = cardData[3].TrimEnd();
                additionalData3 = cardData[1];

                return status;
            }
        }

        protected class DefaulProcessor : ICustomEvent
        {
            /// <summary>
            /// Runs when a mapping's Name is exactly "DefaulProcessor". It does no parsing and
            /// always returns true.
            /// </summary>
            public bool ProcessEventData(string enventType, string eventData, out string recordSubType, out decimal amount, out long transactionId, out string additionalData, out string additionalData2, out string additionalData3)
            {
                bool status = true;                
                recordSubType = string.Empty;
                amount = decimal.Zero;
                transactionId = 0;
                additionalData = string.Empty;                
                additionalData2 = string.Empty;
                additionalData3 = string.Empty;

                // generic type is always 'CustomEvent'
                recordSubType = "CustomEvent";

                // store event type into AdditionalInfo for generic type, so it can be used for backoffice reporting
                additionalData = enventType;
                
                // Values longer than 100 characters are split. For example, 250 characters give
                // the first 100 to additionalData2 and the remaining 150 to additionalData3, each
                // with '|' replaced.
                if (eventData.Length > 100)
                {
                    additionalData2 = eventData.Substring(0, 100).Replace("|", NewPOSTLDConfiguration.NewPOSTLDOtherInfoDelimiterCharacter);
                    additionalData3 = eventData.Substring(100).Replace("|", NewPOSTLDConfiguration.NewPOSTLDOtherInfoDelimiterCharacter);
                    return status;
                }
                  
                // the event data is emitted as is without parsing out any data.
                additionalData2 = eventData.Replace("|", NewPOSTLDConfiguration.NewPOSTLDOtherInfoDelimiterCharacter);

                return status;
            }          
        }
    }
}
