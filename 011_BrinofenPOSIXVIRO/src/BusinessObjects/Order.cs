/*
 * Turns one IXVIRO order push, an XmlDocument rooted at IXVIRODataPush, into a flat list of
 * TransactionSales records. The constructor does all the parsing up front. The header is built
 * first: every later record copies its transaction, entity, register, clerk and business-day
 * fields, and parsing it also fills the tax amount and the three order timestamps that later steps
 * read. Line items with their item discounts, the control record, tax, order-level discounts,
 * payments and service events follow, all drawing sequence numbers from one shared counter.
 * ToSalesMain only gathers the finished records into a list and parses nothing itself.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using Brinofen.POS.Common;
using Brinofen.POS.Common.Base;
using Brinofen.POS.IXVIRO.BusinessObjects.Interface;
using Brinofen.LiveLink.Interface;

using RENVATEC.Utilities;

namespace Brinofen.POS.IXVIRO.BusinessObjects
{
    using TransactionSales = Brinofen.BusinessObjects.LiveLink.Sales;

    /// <summary>
    /// Each instance holds the records of a single order. They are fixed once the constructor
    /// returns, and ToSalesMain builds a new list over them on every call.
    /// </summary>
    public class Order : ISalesMainConvertible
    {

        #region Members

        /// <summary>
        /// Receives one combined message for each group of failed parses, just before the
        /// InvalidCastException is thrown.
        /// </summary>
        readonly ILogger _logger;
        /// <summary>
        /// Used as the record subtype, PLUCode and subtype description of the advertising control
        /// record.
        /// </summary>
        const string AdvertisingFeeDesc = "AdvertisingFee";
        /// <summary>
        /// Together with CashChangeDesc and DetailSeparator, forms the PLUCode of a change record
        /// by plain concatenation: code, separator, description.
        /// </summary>
        const string CashChangeCode   = "CASH CHANGE";
        const string CashChangeDesc   = "Cash";
        const string DetailSeparator  = ">><<";

        /// <summary>
        /// Built before anything else, because every other record copies its identifying fields.
        /// </summary>
        TransactionSales Header { get; set; }

        List<TransactionSales> Items { get; set; }

        /// <summary>
        /// Discounts attached to a line item, with ParentId set to that item's sequence number.
        /// Discounts whose summed amount is zero are dropped.
        /// </summary>
        List<TransactionSales> ItemDiscounts { get; set; }

        /// <summary>
        /// Order-level discounts from DiscountDetails, with ParentId set to Int64.MinValue because
        /// they belong to no item. Zero-amount ones are dropped.
        /// </summary>
        List<TransactionSales> Discounts { get; set; }

        List<TransactionSales> Payments { get; set; }

        /// <summary>
        /// Three status records, built last, in the order OrderStart, Tendered, BumpTime.
        /// </summary>
        List<TransactionSales> ServiceEvents { get; set; }

        /// <summary>
        /// Null when the push has no Advertising node, and ToSalesMain then leaves it out.
        /// </summary>
        TransactionSales ControlInfo { get; set; }

        /// <summary>
        /// Null when the order's TaxAmount is zero. Otherwise it is built from the header and that
        /// amount.
        /// </summary>
        Tax Tax;

        /// <summary>
        /// Filled by BuildHeader through the TaxAmount parse. The constructor reads it afterwards
        /// to decide whether a Tax is built.
        /// </summary>
        decimal _taxAmount;
        /// <summary>
        /// Set by BuildHeader. They choose the header's ActualPollDate and feed the service-event
        /// records.
        /// </summary>
        DateTime _startTime;
        DateTime _paidTime;
        DateTime _bumpTime;

        /// <summary>
        /// Shared counter behind both GenerateSeqNo overloads. It holds the next number to hand
        /// out.
        /// </summary>
        int _seqNo;
        int _entityId;

        #endregion


        #region Constructor

        /// <summary>
        /// Orders constructor
        /// </summary>
        /// <param name="orderXml">order xml</param>
        public Order( int entityId, XmlDocument orderXml, ILogger logger )
        {
            _entityId = entityId;
            // Starting at zero means the header, built next, gets sequence number 0.
            _seqNo = 0;
            _logger = logger;
            // Every list starts empty, so ToSalesMain can test it with Any() even when the push
            // has no items, discounts or payments.
            Items         = new List< TransactionSales >();
            ItemDiscounts = new List< TransactionSales >();
            Discounts     = new List< TransactionSales >();
            Payments      = new List< TransactionSales >();
            ServiceEvents = new List<TransactionSales>();

            // Must run before every other builder. They all read Header, and this call also fills
            // _taxAmount and the three time fields.
            Header = BuildHeader( orderXml );

            // The OrderDetails node must exist because its ChildNodes are read directly. Each
            // child becomes one line item.
            foreach( XmlNode item in orderXml.SelectSingleNode( "/IXVIRODataPush/OrderDetails" ).ChildNodes )
            {
                var lineItem = BuildLineItem( item );
                Items.Add( lineItem );

                // Item discounts are built right after their item, so their sequence numbers
                // continue from it. For example, an item with OrderSeq 5 gets 5 and its two
                // discounts get 6 and 7.
                foreach( XmlNode discount in item.SelectNodes( "Discount" ) )
                {
                    var discountItem = BuildDiscountItem( discount, lineItem.SequenceNo );

                    // A discount that sums to zero still uses up a sequence number but is not
                    // kept.
                    if( discountItem.PollAmount != 0 )
                        ItemDiscounts.Add( discountItem );
               }
            }

            // Built here, after the line items, so its sequence number follows theirs and comes
            // before the order discounts and payments. ToSalesMain still appends it last.
            ControlInfo = BuildControlInfo( orderXml );
			
            if( _taxAmount != 0 )
                Tax = new Tax( Header, _taxAmount );

            // DiscountDetails must exist as well. Its children are discounts on the whole order.
            foreach( XmlNode discount in orderXml.SelectSingleNode( "/IXVIRODataPush/DiscountDetails" ).ChildNodes )
            {
                // Passing Int64.MinValue as the parent marks a discount that belongs to the order
                // rather than to a line item.
                var discountItem = BuildDiscountItem( discount, Int64.MinValue );

                if( discountItem.PollAmount != 0 )
                    Discounts.Add( discountItem );
            }


            // PaymentDetails must exist. Each child is one payment.
            foreach( XmlNode payment in orderXml.SelectSingleNode( "/IXVIRODataPush/PaymentDetails" ).ChildNodes )
            {
                // A single payment node can yield two records: the tender and its change.
                var paymentItems = BuildPaymentItems( payment );
                paymentItems.ForEach( payItem => Payments.Add( payItem ) );
            }

            // Runs after the payments, so the three event records take the highest sequence
            // numbers.
            ServiceEvents = BuildServiceEventItems(_startTime, _paidTime, _bumpTime );
        }

        #endregion

        #region Methods ISalesMainConvertible implementation

        /// <summary>
        /// Create the control info
        /// </summary>
        /// <param name="orderXml">IXVIRO order</param>
        /// <returns>Control info</returns>
        TransactionSales BuildControlInfo(XmlDocument orderXml) 
        {
            var errorLogs = new List< string >();

            // Without an Advertising node the method returns null and no control record is
            // produced.
            var advertising = orderXml.SelectSingleNode( "/IXVIRODataPush/Advertising" );

            if( advertising != null )
            {
                //The advertising product price
                 decimal advertisingFee = default( decimal);
                
                // If the text does not parse, TryParse leaves advertisingFee at zero, and that is
                // the amount the record below carries.
                if( !decimal.TryParse( advertising.InnerXml, out advertisingFee ) )
                    errorLogs.Add( string.Format( "Could not parse Advertising [{0}] to type decimal.", advertising.InnerXml ) );


                    // The record copies its identity fields from Header and carries the fee as
                    // PollAmount with tax switched off. Its sequence number is the next one after
                    // the line items and their discounts.
                    return new TransactionSales
                           {
                               RecordType = "C",
                               TransactionID = Header.TransactionID,
                               RecordSubType = AdvertisingFeeDesc,
                               EntityID = Header.EntityID,
                               PollDate = Header.PollDate,
                               PollCount = 1,
                               PollAmount = advertisingFee,
                               ClerkID = Header.ClerkID,
                               ClerkName = Header.ClerkName,

                               CustomerID = Header.CustomerID,
                               Synced = 0,

                               
                               PLUCodeID = 0,
                               PLUCode  = AdvertisingFeeDesc,
                               SequenceNo = GenerateSeqNo(),
                               Flag = Header.Flag,
                               ApplyTax = 0,
                               ItemTax = 0,
                               PriceLevel = null,
                               DateAdded = Header.DateAdded,
                               SubTypeDescription = AdvertisingFeeDesc,
                               POSTransactionID = Header.POSTransactionID,
                               TransactionVersion = Header.TransactionVersion,
                               SyncToken = null,
                               ParentId = Header.ParentId,
                               BusinessDay = Header.BusinessDay,
                               ItemDiscount = null
                           };
            }

            if( errorLogs.Count > 0 )
            {
                _logger.LogError( MxLogger.LogCategory.Error, String.Join( Environment.NewLine, errorLogs.ToArray() ) );
                throw new InvalidCastException( "IXVIRO POS - Error parsing incomming Order XML.  See error logs for detailed information." );
            }

            return null;
        }


        /// <summary>
        /// Build the Header SalesMain line
        /// </summary>
        /// <param name="orderXml">IXVIRO order</param>
        /// <returns></returns>
        TransactionSales BuildHeader( XmlDocument orderXml )
        {
            // Parse failures are collected rather than thrown one by one, so a single log entry
            // lists every bad header value.
            var errorLogs = new List< string >();
            
            //1st step, convert string to value type
            var registerId = 0;
            // Each node read here must exist. SelectSingleNode returns null for a missing node,
            // and reading InnerXml on null throws NullReferenceException instead of adding to the
            // log.
            if( !Int32.TryParse( orderXml.SelectSingleNode( "/IXVIRODataPush/POS" ).InnerXml, out registerId ) )
                errorLogs.Add( string.Format( "Could not parse POS [{0}] to type int.", orderXml.SelectSingleNode( "/IXVIRODataPush/POS" ).InnerXml ) );

            var posSubTotal = 0m;
            // Numbers and dates in this method are parsed with the current culture's formats.
            if( !Decimal.TryParse( orderXml.SelectSingleNode( "/IXVIRODataPush/Amount" ).InnerXml, out posSubTotal ) )
                errorLogs.Add( string.Format( "Could not parse Amount [{0}] to type decimal.", orderXml.SelectSingleNode( "/IXVIRODataPush/Amount" ).InnerXml ) );

            // Parses straight into the _taxAmount field, which the constructor reads once the
            // header exists.
            if( !Decimal.TryParse( orderXml.SelectSingleNode( "/IXVIRODataPush/TaxAmount" ).InnerXml, out _taxAmount ) )
                errorLogs.Add( string.Format( "Could not parse TaxAmount [{0}] to type decimal.", orderXml.SelectSingleNode( "/IXVIRODataPush/TaxAmount" ).InnerXml ) );

            var orderId = 0L;
            if( !Int64.TryParse( orderXml.SelectSingleNode( "/IXVIRODataPush/OrderNo" ).InnerXml, out orderId ) )
                errorLogs.Add( string.Format( "Could not parse OrderNo [{0}] to type long.", orderXml.SelectSingleNode( "/IXVIRODataPush/OrderNo" ).InnerXml ) );

            var clerkId = 0;
            // Unlike the other fields, an unreadable clerk id is not an error. It simply becomes
            // 0.
            if( !Int32.TryParse( orderXml.SelectSingleNode( "/IXVIRODataPush/EmployeeClockin" ).InnerXml, out clerkId ) )
                clerkId = 0;

            DateTime businessDate;
            if( !DateTime.TryParse( orderXml.SelectSingleNode( "/IXVIRODataPush/BusinessDate" ).InnerXml, out businessDate ) )
                errorLogs.Add( string.Format( "Could not parse BusinessDate [{0}] to type DateTime.", orderXml.SelectSingleNode( "/IXVIRODataPush/BusinessDate" ).InnerXml ) );

            // The three timestamps are kept in fields for the poll-date choice below and for the
            // service-event records.
            if( !DateTime.TryParse( orderXml.SelectSingleNode( "/IXVIRODataPush/StartTime" ).InnerXml, out _startTime ) )
                errorLogs.Add( string.Format( "Could not parse StartTime [{0}] to type DateTime.", orderXml.SelectSingleNode( "/IXVIRODataPush/StartTime" ).InnerXml ) );

            if( !DateTime.TryParse( orderXml.SelectSingleNode( "/IXVIRODataPush/PaidTime" ).InnerXml, out _paidTime ) )
                errorLogs.Add( string.Format( "Could not parse PaidTime [{0}] to type DateTime.", orderXml.SelectSingleNode( "/IXVIRODataPush/PaidTime" ).InnerXml ) );

            if( !DateTime.TryParse( orderXml.SelectSingleNode( "/IXVIRODataPush/BumpTime" ).InnerXml, out _bumpTime ) )
                errorLogs.Add( string.Format( "Could not parse BumpTime [{0}] to type DateTime.", orderXml.SelectSingleNode( "/IXVIRODataPush/BumpTime" ).InnerXml ) );

            if( errorLogs.Count > 0 )
            {
                // The log entry is written before InvalidCastException is thrown, so a bad header
                // stops construction before any record exists.
                _logger.LogError( MxLogger.LogCategory.Error, String.Join( Environment.NewLine, errorLogs.ToArray() ) );
                throw new InvalidCastException( "IXVIRO POS - Error parsing incomming Order XML.  See error logs for detailed information." );
            }
            var cashierName   = orderXml.SelectSingleNode( "/IXVIRODataPush/EmployeeName" ).InnerXml;
            var uniqueTransId = orderXml.SelectSingleNode( "/IXVIRODataPush/UniqueTransID" ).InnerXml; //NOTE:  Stored in PLUCode
            var serviceType   = orderXml.SelectSingleNode( "/IXVIRODataPush/ServiceType" ).InnerXml;

            //NOTE:  Poll date actually comes in as the business date;  however to not effect existing tables, we will store in the ActualPollDate
            DateTime actualPollDate;
            // The configuration setting picks which timestamp becomes ActualPollDate. Any value
            // other than the three names falls back to PaidTime.
            switch( IXVIROConfiguration.IXVIROServiceTypeTimeForPollDate )
            {
                case "StartTime":
                    actualPollDate = _startTime;
                    break;
                case "PaidTime":
                    actualPollDate = _paidTime;
                    break;
                case "BumpTime":
                    actualPollDate = _bumpTime;
                    break;
                //Fail Save
                default:
                    actualPollDate = _paidTime;
                    break;
            }

            // PollAmount adds tax to the pushed subtotal, so Amount 10.00 with TaxAmount 0.80
            // gives 10.80. ApplyTax is 1 only for a positive tax, so a negative tax leaves it at
            // 0. As the first numbered record, the header takes sequence number 0.
            return new TransactionSales
                       {
                           RecordType = "H",
                           TransactionID   = orderId,
                           POSTransactionID = orderId,

                           EntityID     = _entityId,
                           RegisterID   = registerId,
                           ClerkID      = clerkId,
                           ClerkName    = cashierName,
                           ActualPollDate = actualPollDate,
                           PollCount    = 1,
                           PollAmount   = posSubTotal + _taxAmount,
                           PLUCode      = uniqueTransId,
                           Flag = GetServiceTypeFlag(serviceType),
                           ApplyTax     = _taxAmount > 0 ? 1 : 0,
                           BusinessDay  = businessDate,
                           RecordSubType = "Sales",
                           TransactionVersion = 0,
                           SequenceNo = GenerateSeqNo()
                       };
        }

        /// <summary>
        /// Returns the current counter value and then advances it, so consecutive calls give 0, 1,
        /// 2 and so on.
        /// </summary>
        int GenerateSeqNo()
        {
            return _seqNo++;
        }

        /// <summary>
        /// Moves the counter to the given value, returns that value and leaves the counter one past
        /// it. A line item with OrderSeq 12 gets 12, and the next plain call gives 13. Numbers stay
        /// distinct only while each OrderSeq is above every number already issued.
        /// </summary>
        int GenerateSeqNo( int seqNo )
        {
            _seqNo = seqNo;
            return _seqNo++;
        }

        /// <summary>
        /// Build Line Item
        /// </summary>
        /// <param name="orderLine">line item xml</param>
        /// <returns>line Item</returns>
        TransactionSales BuildLineItem( XmlNode orderLine )
        {
            // Each line node must hold OrderSeq, ProdPrice, ProdTax, TotalPrice, Quantity and
            // isCondiment. Any of them that fails to parse is logged, and the exception names the
            // node.
            var errorLogs = new List< string >();

            var seq = 0;
            if( !Int32.TryParse( orderLine.SelectSingleNode( "OrderSeq" ).InnerXml, out seq ) )
                errorLogs.Add( string.Format( "Could not parse OrderSeq [{0}] to type int.", orderLine.SelectSingleNode( "OrderSeq" ).InnerXml ) );

            decimal price;
            if( !decimal.TryParse( orderLine.SelectSingleNode( "ProdPrice" ).InnerXml, out price ) )
                errorLogs.Add( string.Format( "Could not parse ProdPrice [{0}] to type decimal.", orderLine.SelectSingleNode( "ProdPrice" ).InnerXml ) );

            decimal tax;
            if( !decimal.TryParse( orderLine.SelectSingleNode( "ProdTax" ).InnerXml, out tax ) )
                errorLogs.Add( string.Format( "Could not parse ProdTax [{0}] to type decimal.", orderLine.SelectSingleNode( "ProdTax" ).InnerXml ) );

            decimal totalPrice;
            if( !decimal.TryParse( orderLine.SelectSingleNode( "TotalPrice" ).InnerXml, out totalPrice ) )
                errorLogs.Add( string.Format( "Could not parse TotalPrice [{0}] to type decimal.", orderLine.SelectSingleNode( "TotalPrice" ).InnerXml ) );

            double quantity;
            // Quantity is a double, so fractional quantities pass through into PollCount.
            if( !double.TryParse( orderLine.SelectSingleNode( "Quantity" ).InnerXml, out quantity ) )
                errorLogs.Add( string.Format( "Could not parse Quantity [{0}] to type double.", orderLine.SelectSingleNode( "Quantity" ).InnerXml ) );

            bool isCondiment;
            // bool.TryParse accepts only True or False in any letter case, so values such as 1 or
            // yes fail and stop the order.
            if( !bool.TryParse( orderLine.SelectSingleNode( "isCondiment" ).InnerXml, out isCondiment ) )
                errorLogs.Add( string.Format( "Could not parse isCondiment [{0}] to type bool.", orderLine.SelectSingleNode( "isCondiment" ).InnerXml ) );

            if( errorLogs.Count > 0 )
            {
                _logger.LogError( MxLogger.LogCategory.Error, String.Join( Environment.NewLine, errorLogs.ToArray() ) );
                // The thrown message carries the node name so the failing line can be found in the
                // push.
                throw new InvalidCastException( String.Format( "IXVIRO POS - Error parsing incomming Order XML, Node: {0}.  See error logs for detailed information.", orderLine.Name ) );
            }


            var productCode = orderLine.SelectSingleNode( "OrderProd" ).InnerXml;

            // PollAmount is the pushed TotalPrice as given, not recomputed from price and
            // quantity. ApplyTax is 1 for any nonzero ProdTax, including a negative one. The
            // sequence number is the item's own OrderSeq, which also resets the shared counter.
            return new TransactionSales
                   {
                       RecordType       = "I",
                       RecordSubType    = "Item",
                       TransactionID    = Header.TransactionID,
                       POSTransactionID = Header.POSTransactionID,
                       EntityID         = Header.EntityID,

                       RegisterID    = Header.RegisterID,
                       ClerkID       = Header.ClerkID,
                       ClerkName     = Header.ClerkName,
                       PollDate      = Header.PollDate,
                       PollCount     = quantity,
                       PollAmount    = totalPrice,
                       ItemTax       = tax, 
                       ApplyTax      = tax != 0 ? 1 : 0,
                       PLUCode       = productCode,
                       BusinessDay   = Header.BusinessDay,
                       TransactionVersion = 0,
                       SequenceNo    = GenerateSeqNo( seq )
                   };
        }

        /// <summary>
        /// Builds the discount item
        /// </summary>
        /// <param name="discount">discount xml</param>
        /// <param name="parentSeqNo">The Parent sequence</param>
        /// <returns></returns>
        TransactionSales BuildDiscountItem( XmlNode discount, long parentSeqNo )
        {
            var errorLogs    = new List< string >();
            // The discount Type text becomes the record's PLUCode.
            var discountCode = discount.SelectSingleNode("Type").InnerXml;

            decimal discountPrice;
            if( !decimal.TryParse( discount.SelectSingleNode( "Amount" ).InnerXml, out discountPrice ) )
                errorLogs.Add( string.Format( "Could not parse Amount [{0}] to type {1}.", discount.SelectSingleNode( "Amount" ).InnerXml, discountPrice.GetType().Name ) );

            decimal discountTax = 0;
            // GSTDiscount is optional. When it is absent, the tax portion stays 0 and the amount
            // is used unchanged.
            XmlNode gstNode = discount.SelectSingleNode("GSTDiscount");
            if (gstNode != null && !decimal.TryParse(gstNode.InnerXml, out discountTax))
                errorLogs.Add(string.Format("Could not parse GSTDiscount [{0}] to type {1}.", gstNode.InnerXml, discountTax.GetType().Name));

            double quantity;
            // Quantity is required on every discount node and becomes PollCount.
            if( !double.TryParse( discount.SelectSingleNode( "Quantity" ).InnerXml, out quantity ) )
                errorLogs.Add( string.Format( "Could not parse Quantity [{0}] to type {1}.", discount.SelectSingleNode( "Quantity" ).InnerXml, quantity.GetType().Name ) );

            if( errorLogs.Count > 0 )
            {
                _logger.LogError( MxLogger.LogCategory.Error, String.Join( Environment.NewLine, errorLogs.ToArray() ) );
                // As with line items, the exception names the offending node after the combined
                // log entry.
                throw new InvalidCastException( String.Format( "IXVIRO POS - Error parsing incomming Order XML, Node: {0}.  See error logs for detailed information.", discount.Name ) );
            }

            // The tax portion is folded into the amount: Amount 2.00 with GSTDiscount 0.20 gives
            // PollAmount 2.20 and ItemTax 0.20. The constructor's zero check runs on this summed
            // value.
            discountPrice += discountTax;
            
            
            // ParentId links an item discount to its item's sequence number. For order discounts
            // it is Int64.MinValue.
            return new TransactionSales
                   {
                       RecordType       = "F",
                       RecordSubType    = "Discount",
                       SubTypeDescription = "Discount",
                       TransactionID    = Header.TransactionID,
                       POSTransactionID = Header.POSTransactionID,
                       EntityID         = Header.EntityID,
                       RegisterID       = Header.RegisterID,
                       ClerkID          = Header.ClerkID,
                       ClerkName        = Header.ClerkName,
                       PollDate         = Header.PollDate,
                       PollCount        = quantity,
                       PollAmount       = discountPrice,
                       ItemTax    = discountTax,
                       PLUCode          = discountCode,
                       BusinessDay      = Header.BusinessDay,
                       TransactionVersion = 0,
                       SequenceNo       = GenerateSeqNo(),
                       ParentId = parentSeqNo
                   };
        }

        /// <summary>
        /// Build the payment line
        /// </summary>
        /// <param name="payment">payment item</param>
        /// <returns>payment line</returns>
        List<TransactionSales> BuildPaymentItems( XmlNode payment )
        {
            var errorLogs = new List< string >();

            decimal paymentAmount;
            if( !decimal.TryParse( payment.SelectSingleNode( "PaymentAmount" ).InnerXml, out paymentAmount ) )
                errorLogs.Add( string.Format( "Could not parse PaymentAmount [{0}] to type decimal.", payment.SelectSingleNode( "PaymentAmount" ).InnerXml ) );

            decimal returnAmt;
            // Change is required on every payment node, even when it is zero.
            if( !decimal.TryParse( payment.SelectSingleNode( "Change" ).InnerXml, out returnAmt ) )
                errorLogs.Add( string.Format( "Could not parse Change [{0}] to type decimal.", payment.SelectSingleNode( "Change" ).InnerXml ) );

            if( errorLogs.Count > 0 )
            {
                _logger.LogError( MxLogger.LogCategory.Error, String.Join( Environment.NewLine, errorLogs.ToArray() ) );
                throw new InvalidCastException( String.Format( "IXVIRO POS - Error parsing incomming Order XML, Node: {0}.  See error logs for detailed information.", payment.Name ) );
            }


            // PaymentCode becomes the tender record's PLUCode.
            var paymentName = payment.SelectSingleNode( "PaymentCode" ).InnerXml;

            // The tender record carries the full PaymentAmount with a count of 1.
            var cashItem = new TransactionSales
                   {
                       RecordType       = "F",
                       RecordSubType    = "Payment",
                       SubTypeDescription = "Payment",
                       TransactionID    = Header.TransactionID,
                       POSTransactionID = Header.POSTransactionID,
                       EntityID         = Header.EntityID,

                       RegisterID  = Header.RegisterID,
                       ClerkID     = Header.ClerkID,
                       ClerkName   = Header.ClerkName,
                       PollDate    = Header.PollDate,
                       PollCount   = 1,
                       PollAmount  = paymentAmount,
                       PLUCode     = paymentName,
                       BusinessDay = Header.BusinessDay,
                       TransactionVersion = 0,
                       SequenceNo  = GenerateSeqNo()
                   };

            var paymentItems = new List<TransactionSales>();

            paymentItems.Add( cashItem );

            // A change record is added only for nonzero change. It carries the negated change with
            // a count of 0, so PaymentAmount 20.00 with Change 5.20 gives records of 20.00 and
            // -5.20, netting 14.80.
            if( returnAmt != 0 )
            {
                var changeItem = new TransactionSales
                                     {
                                         RecordType = "F",
                                         RecordSubType = "Payment",
                                         SubTypeDescription = "Payment",
                                         TransactionID = Header.TransactionID,
                                         POSTransactionID = Header.POSTransactionID,
                                         EntityID = Header.EntityID,

                                         RegisterID = Header.RegisterID,
                                         ClerkID = Header.ClerkID,
                                         ClerkName = Header.ClerkName,
                                         PollDate = Header.PollDate,
                                         PollCount = 0,
                                         PollAmount = -1 * returnAmt,
                                         PLUCode = String.Format( "{0}{1}{2}", CashChangeCode, DetailSeparator, CashChangeDesc ),
                                         BusinessDay = Header.BusinessDay,
                                         TransactionVersion = 0,
                                         SequenceNo = GenerateSeqNo()
                                     };
                paymentItems.Add( changeItem );
            }

            return paymentItems;
        }

        /// <summary>
        /// Build the control SalesMain Items
        /// </summary>
        /// <param name="startTime"></param>
        /// <param name="paidTime"></param>
        /// <param name="bumpTime"></param>
        /// <returns></returns>
        List<TransactionSales> BuildServiceEventItems(DateTime startTime, DateTime paidTime, DateTime bumpTime)
        {
            // Each record stores its timestamp as text in PLUCode, formatted yyyy-MM-dd HH:mm:ss.
            // The list order fixes their sequence numbers.
            return new List<TransactionSales> {
                                                  new TransactionSales {
                                                                           // OrderStart carries no amount. Tendered and
                                                                           // BumpTime carry the seconds elapsed since the
                                                                           // start, rounded to two places, so a start at
                                                                           // 12:00:00 and payment at 12:03:30 give 210. A
                                                                           // timestamp earlier than the start gives a negative
                                                                           // value.
                                                                           RecordType = "S", 
                                                                           RecordSubType = "OrderStart",
                                                                           SubTypeDescription = "OrderStart",
                                                                           TransactionID = Header.TransactionID,
                                                                           POSTransactionID = Header.POSTransactionID,
                                                                           EntityID = Header.EntityID, 
                                                                           RegisterID = Header.RegisterID,
                                                                           ClerkID = Header.ClerkID, 
                                                                           ClerkName = Header.ClerkName,
                                                                           PollDate = Header.PollDate, 
                                                                           PollCount = 1, 
                                                                           PollAmount = 0, 
                                                                           PLUCode = startTime.ToString( "yyyy-MM-dd HH:mm:ss" ), 
                                                                           BusinessDay = Header.BusinessDay,
                                                                           TransactionVersion = 0,
                                                                           SequenceNo = GenerateSeqNo()
                                                                       },
                                                  new TransactionSales {
                                                                           RecordType = "S", 
                                                                           RecordSubType = "Tendered",
                                                                           SubTypeDescription = "Tendered",
                                                                           TransactionID = Header.TransactionID,
                                                                           POSTransactionID = Header.POSTransactionID,
                                                                           EntityID = Header.EntityID, 
                                                                           RegisterID = Header.RegisterID,
                                                                           ClerkID = Header.ClerkID, 
                                                                           ClerkName = Header.ClerkName,
                                                                           PollDate = Header.PollDate, 
                                                                           PollCount = 1, 
                                                                           PollAmount = (decimal)Math.Round(paidTime.Subtract(startTime).TotalSeconds, 2), 
                                                                           PLUCode = paidTime.ToString( "yyyy-MM-dd HH:mm:ss" ), 
                                                                           BusinessDay = Header.BusinessDay,
                                                                           TransactionVersion = 0,
                                                                           SequenceNo = GenerateSeqNo()
                                                                       },
                                                  new TransactionSales {
                                                                           RecordType = "S", 
                                                                           RecordSubType = "BumpTime",
                                                                           SubTypeDescription = "BumpTime",
                                                                           TransactionID = Header.TransactionID,
                                                                           POSTransactionID = Header.POSTransactionID,
                                                                           EntityID = Header.EntityID, 
                                                                           RegisterID = Header.RegisterID,
                                                                           ClerkID = Header.ClerkID, 
                                                                           ClerkName = Header.ClerkName,
                                                                           PollDate = Header.PollDate, 
                                                                           PollCount = 1, 

                                                                           PollAmount = (decimal)Math.Round(bumpTime.Subtract(startTime).TotalSeconds, 2), 
                                                                           PLUCode = bumpTime.ToString( "yyyy-MM-dd HH:mm:ss" ), 
                                                                           BusinessDay = Header.BusinessDay,
                                                                           TransactionVersion = 0,
                                                                           SequenceNo = GenerateSeqNo()
                                                                       }};
        }

        /// <summary>
        /// Get the flag type converted from IXVIRO
        /// </summary>
        /// <param name="serviceTypeDescription"></param>
        /// <returns></returns>
        int GetServiceTypeFlag(string serviceTypeDescription)
        {
            // Matching ignores letter case, but surrounding spaces or other spellings do not
            // match.
            switch (serviceTypeDescription.ToUpper())
            {
                // Pairs of spellings share one flag.
                case "CARRY":
                case "TAKE OUT":
                    return 0;
                case "PICK UP":
                    return 1;
                case "DELIVERY":
                    return 2;
                case "TABLE":
                case "EAT IN":
                    return 3;
                case "DRIVE THRU":
                case "DRIVE THROUGH":
                    return 4;
                default:
                    // Any unrecognised service type maps to 0, the same as carry-out.
                    return 0;
            }
        }


        /// <summary>
        /// Returns the records grouped by kind, not by sequence number: header, line items, order
        /// discounts, item discounts, tax records, payments, service events, then the control
        /// record. Each call builds a fresh list.
        /// </summary>
        public List<TransactionSales> ToSalesMain()
        {
            //Add the order items
            var tItems = new List<TransactionSales>();
            
            tItems.Add( Header );

            if( Items.Any())
                tItems.AddRange(  Items );

            if( Discounts.Any())
                tItems.AddRange( Discounts );

            if( ItemDiscounts.Any())
                tItems.AddRange( ItemDiscounts );

            // Tax exists only when the order's tax was nonzero. Its own records are added in
            // whatever form it produces.
            if( Tax != null )
                tItems.AddRange( Tax.ToSalesMain() );

            if( Payments.Any())
                tItems.AddRange( Payments );

            if( ServiceEvents.Any())
                tItems.AddRange( ServiceEvents );

            // The control record is present only when the push had an Advertising node.
            if( ControlInfo != null )
                tItems.Add( ControlInfo );

            return tItems;
        }

        #endregion


        #region Properties

        /// <summary>
        /// Gets a flag for whether or not to verify the transaction ID exists before attempting an insert
        /// </summary>
        public bool CheckExistTransactionBeforeInsert
        {
            // Always true for this order type, so an existing transaction ID is checked before
            // every insert.
            get { return true; }
        }

        #endregion
    }
}
