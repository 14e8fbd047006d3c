/*
 * Reads point-of-sale orders, refunds, drawer loans, drawer bleeds and cashier close-outs from an
 * Access database through the MXOleDBServer component, and turns the returned rows into
 * SalesItemRecord lists wrapped in SalesTransaction objects. The header methods select rows
 * changed after a start date and map each row through ISalesItemBuilder. Callers then pass each
 * header back to the matching Get...For method to build the full transaction. For an ordinary
 * order, GetTransactionFor unions the item, header, financial and voucher selects from
 * SqlStringConstants into one query, runs a second union of seven service-time selects, and
 * appends delivery, tax and update-time records. Every query goes through Execute, which logs any
 * error message the server call returns rather than raising it.
 */
namespace Brinofen.POS.HomeService.POSDataAccess
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.OleDb;
    using System.Linq;

    using RENVATEC.Utilities;
    using Brinofen.BusinessObjects.LiveLink;
    using Brinofen.POS.Common.Base;
    using Brinofen.POS.Common.Base.BusinessObjects;
    using Brinofen.POS.HomeService.BusinessObjects;
    using MXOleDBServer;

    /// <summary>
    /// Holds no per-order state, so the same instance can serve many header and transaction calls.
    /// The only mutable field is the connection kept for shared-connection mode.
    /// </summary>
    public class AccessRepository : IAccessRepository
    {
        private readonly ILogger _logger;
        private readonly string _connectionString;
        /// <summary>
        /// When true, Execute passes _oleDbConnection to the server call by reference, so one
        /// connection field carries across queries. When false, that field is never touched.
        /// </summary>
        private readonly bool _sharedConnection;
        private readonly ISalesItemBuilder _salesBuilder;
        /// <summary>
        /// Only ever written through the ref argument in Execute. It stays null until the first
        /// shared-connection query runs.
        /// </summary>
        private OleDbConnection _oleDbConnection;

        public AccessRepository(ILogger logger, string connectionString, bool sharedConnection, ISalesItemBuilder salesBuilder)
        {
            _logger = logger;
            _connectionString = connectionString;           
            _sharedConnection = sharedConnection;
            _salesBuilder = salesBuilder;
        }

        public List<SalesItemRecord> GetSalesHeaderTransactions(DateTime startDate)
        {
            // The start date becomes an Access date literal between # signs inside AllHeadersSql.
            // Only completed ('C') or refunded ('X') orders whose Last_Update is later than it are
            // returned.
            var result = Execute(string.Format(SqlStringConstants.AllHeadersSql, startDate.ToString("yyyy-MM-dd HH:mm:ss")),"SaleItemHeader");
            var headers = new List<SalesItemRecord>();
            foreach (DataRow headerRow in result.Tables[0].Rows)
            {
                headers.Add(_salesBuilder.GetSalesItemHeader(headerRow));
            }

            return headers;
        }

        /// <summary>
        /// Expects the union query to return at least one row. Rows[0] is read without a count
        /// check.
        /// </summary>
        public ISalesTransaction GetTransactionFor(SalesItemRecord headerRecord)
        {
            var posTransactionId = headerRecord.POSTransactionId;
            var sql = GetAllRecordsSqlForTransaction(posTransactionId);
            var temp = Execute(sql, "TransactionItem");
            var firstRow = temp.Tables[0].Rows[0];
            // Status comes from Order_Header in all four unioned selects, so every row of one
            // order carries the same value. This makes the first row a valid test whatever order
            // the union returns rows in.
            if (IsRefund(firstRow))
            {
                // A refunded order is rebuilt from its first row alone, and its item, voucher and
                // service-time rows are not used.
                return GetRefundsTransactionsFor(_salesBuilder.GetSalesItemHeader(firstRow));
            }

            return GetSalesTransactionFor(posTransactionId, temp);
        }

        public IEnumerable<SalesItemRecord> GetDrawerLoanHeaderTransactions(DateTime startDate)
        {
            // Refund rows with type 'F' are drawer loans. The text matches
            // SqlStringConstants.DrawerLoan.
            var result = Execute(string.Format("select Refund.Rider_Id, Refund.Refund_Id, Rider.Rider_Name, Refund.Refund_Type, Refund.Date_Refund, Refund.MO_Refund from Rider inner join Refund on Refund.Rider_Id = Rider.Rider_Id Where Refund.Date_Refund > #{0}# and Refund.Refund_Type='F' ", startDate.ToString("yyyy-MM-dd HH:mm:ss")), "SaleItemHeader");
            var headers = new List<SalesItemRecord>();
            foreach (DataRow headerRow in result.Tables[0].Rows)
            {
                headers.Add(_salesBuilder.GetDrawerLoanHeader(headerRow));
            }
            return headers;
        }

        public IEnumerable<SalesItemRecord> GetDrawerBleedHeaderTransactions(DateTime startDate)
        {
            // Same query as the loan one except Refund_Type 'B', which marks drawer bleeds. The
            // text matches SqlStringConstants.DrawerBleed.
            var result = Execute(string.Format("select Refund.Rider_Id, Refund.Refund_Id, Rider.Rider_Name, Refund.Refund_Type, Refund.Date_Refund, Refund.MO_Refund from Rider inner join Refund on Refund.Rider_Id = Rider.Rider_Id Where Refund.Date_Refund > #{0}# and Refund.Refund_Type='B' ", startDate.ToString("yyyy-MM-dd HH:mm:ss")), "SaleItemHeader");
            var headers = new List<SalesItemRecord>();
            foreach (DataRow headerRow in result.Tables[0].Rows)
            {
                headers.Add(_salesBuilder.GetDrawerBleedHeader(headerRow));
            }
            return headers;
        }

        public IEnumerable<SalesItemRecord> GetCashierCloseOutHeaderTransactions(DateTime startDate)
        {
            // Picks riders closed out with status 'O' whose Date_Out is after Date_In and who
            // clocked in after the start date. The text matches
            // SqlStringConstants.CashierCloseOut.
            var result = Execute(string.Format("select Rider_Id, Rider_Code, Rider_Name, Store_ID, Date_In, Date_Out from Rider where Date_Out > Date_In and status='O' and Date_in > #{0}#", startDate.ToString("yyyy-MM-dd HH:mm:ss")), "SaleItemHeader");
            var headers = new List<SalesItemRecord>();
            foreach (DataRow headerRow in result.Tables[0].Rows)
            {
                headers.Add(_salesBuilder.GetCloseOutHeader(headerRow));
            }
            return headers;
        }

        /// <summary>
        /// Needs no database read: the transaction is a copy of the header plus one loan record the
        /// builder derives from that header. Bleed and close-out follow the same two-record shape.
        /// </summary>
        public ISalesTransaction GetDrawerLoanTransactionsFor(SalesItemRecord headerRecord)
        {           
            return new SalesTransaction(
                new List<SalesItemRecord>
                {
                    new SalesItemRecord(headerRecord),
                    _salesBuilder.GetDrawerLoanRecord(headerRecord)
                });            
        }

        public ISalesTransaction GetDrawerBleedTransactionsFor(SalesItemRecord headerRecord)
        {
            return new SalesTransaction(
                new List<SalesItemRecord>
                {
                    new SalesItemRecord(headerRecord),
                    _salesBuilder.GetDrawerBleedRecord(headerRecord)
                });
        }

        public ISalesTransaction GetCashierCloseTransactionsFor(SalesItemRecord headerRecord)
        {
            return new SalesTransaction(
                new List<SalesItemRecord>
                {
                    new SalesItemRecord(headerRecord),
                    _salesBuilder.GetCashierCloseRecord(headerRecord)
                });
        }

        /// <summary>
        /// A new MXOleDBServer is created for each query. The result set is always returned, even
        /// when an error message came back, so callers receive whatever tables the call filled in.
        /// </summary>
        private DataSet Execute(string command,string tableName)
        {
            var errorMessage = string.Empty;
            var data = new DataSet();
            var ole = new global::MXOleDBServer.MXOleDBServer();
            if (_sharedConnection)
            {
                ole.svrMXOleDB_ListAll(_connectionString,command,tableName,ref data,ref errorMessage, ref _oleDbConnection);
            }
            else
            {
                ole.svrMXOleDB_ListAll(_connectionString,command,tableName,ref data,ref errorMessage);
            }
            if (!string.IsNullOrEmpty(errorMessage))
            {
                _logger.LogError(MxLogger.LogCategory.LocalError, "Error occurred when connecting to Access database. Error: {0}", errorMessage);
            }
            return data;
        }

        /// <summary>
        /// Formats each statement with the order id and joins them with " union ". Because " union
        /// " has seven characters and only six are cut, the result keeps one trailing space. For
        /// example, statements A and B give "A union B union ", which is trimmed to "A union B ".
        /// The list must not be empty, or Substring gets a negative length. Plain UNION also drops
        /// rows that are identical across or within the selects.
        /// </summary>
        private string GetAllRecordsSqlForTransaction(IEnumerable<string> sqlStmts, long? poStransactionid)
        {
            var fullStringSql = string.Empty;
            foreach (var sqlStr in sqlStmts)
            {
                fullStringSql += string.Format(sqlStr, poStransactionid) + " union ";
            }

            return fullStringSql.Substring(0, fullStringSql.Length - 6);
        }

        private string GetAllRecordsSqlForTransaction(long? poStransactionid)
        {            
            return GetAllRecordsSqlForTransaction(SqlStringConstants.SqlStatement,poStransactionid);
        }

        private string GetAllSOSRecordsSqlForTransaction(long? poStransactionid)
        {
            return GetAllRecordsSqlForTransaction(SqlStringConstants.SqlSOSStatement, poStransactionid);
        }
        
        /// <summary>
        /// 'X' is the same status AllHeadersSql admits alongside 'C'. Here it marks a refund.
        /// </summary>
        private bool IsRefund(DataRow headerRow)
        {
            return headerRow["Status"].ToString() == "X";
        }

        /// <summary>
        /// Record order in the result is the main union rows with their voucher and delivery
        /// adjustments, then one row per service timestamp, then the update-time record last.
        /// </summary>
        private SalesTransaction GetSalesTransactionFor(long? poStransactionid, DataSet data)
        {
            var headerRow = data.Tables[0].Rows[0]; // there will always be the header data
            var items = new List<SalesItemRecord>();
            CreateSalesTransactions(items,data);
            CreateSOSSalesTransaction(items, poStransactionid);
            CreateUptimeRecord(items, headerRow);
                    
            return new SalesTransaction(items);
        }

        private void CreateUptimeRecord(List<SalesItemRecord> items, DataRow headerRow)
        {
            items.Add(_salesBuilder.GetUpdatetimeRecord(headerRow));
        }

        private void CreateSalesTransactions(List<SalesItemRecord> items, DataSet data)
        {
            // PollCount for the excess record is one unit. The price factor flips the negative
            // remaining payment into a positive excess amount.
            const int poll = 1;
            const int price = -1;

            // Payment rows are recognised by this subtype text. Voucher payments are told apart
            // only by the VOUCHER PLU code that VoucherSql writes into Product_Code.
            var temp = FinancialRecordSubType.Payment.ToString();
            foreach (DataRow dataRow in data.Tables[0].Rows)
            {
                items.Add(_salesBuilder.GetSalesItemRecord(dataRow));
            }

            // Vouchers reduce the first non-voucher payment. For example, a payment of 20 with
            // vouchers of 15 and 10 leaves -5. That adds a Financial Overage record of 5 under
            // "Voucher Excess" and a CashCheck copy of it, and the payment is removed. With
            // vouchers totalling exactly 20 the payment drops to 0 and is removed, but no overage
            // is added.
            var voucherItems = items.Where(x => x.RecordSubType == temp && x.PLUCode == SqlStringConstants.VoucherPluCode).ToList();
            if (voucherItems.Any())
            {
                // If vouchers exist but there is no other payment row, nothing is adjusted and the
                // voucher rows stay as they are.
                var paymentItem = items.FirstOrDefault(x => x.RecordSubType == temp && x.PLUCode != SqlStringConstants.VoucherPluCode);
                if (paymentItem != null)
                {
                    paymentItem.PollAmount = paymentItem.PollAmount - voucherItems.Sum(x => x.PollAmount);
                    if (paymentItem.PollAmount < 0)
                    {
                        var record = new SalesItemRecord(voucherItems.First()) { RecordType = SalesRecordType.Financial, RecordSubType = FinancialRecordSubType.Overage.ToString(), SubTypeDescription = FinancialRecordSubType.Overage.ToString(), PLUCode = SqlStringConstants.VoucherExcessPluCode, PLUCodeID = 0, PollCount = poll, PollAmount = price * paymentItem.PollAmount, ItemTax = 0, ItemDiscount = null, PriceLevel = "" };
                        items.Add(record);

                        var record1 = new SalesItemRecord(record) { RecordType = SalesRecordType.CashCheck, RecordSubType = FinancialRecordSubType.Overage.ToString(), SubTypeDescription = FinancialRecordSubType.Overage.ToString() };
                        items.Add(record1);
                    }

                    if (paymentItem.PollAmount <= 0)
                    {
                        items.Remove(paymentItem);
                    }
                }
            }

            // The delivery item is inserted just before the last Financial record. When a voucher
            // overage was added, that last record is the Overage one. FindLastIndex returns -1 if
            // no Financial record exists, which Insert would reject, so at least one is required.
            var finanacialRecordIndex = items.FindLastIndex(i => i.RecordType == SalesRecordType.Financial);
            // Delivery and tax records are built from the first row of the main union, on the same
            // reasoning that all its rows share the Order_Header columns.
            var row = data.Tables[0].Rows[0];
            items.Insert(finanacialRecordIndex, _salesBuilder.GetDeliveryItemRecord(row));
            items.Add(_salesBuilder.GetDeliveryFinancialRecord(row));
            items.Add(_salesBuilder.GetSalesTaxRecord(row));
            items.Add(_salesBuilder.GetDeliveryTaxRecord(row));
        }

        private void CreateSOSSalesTransaction(List<SalesItemRecord> items, long? poStransactionid)
        {
            // Runs as a separate query because the service-time selects have fewer columns than
            // the main union's selects and could not be unioned with them.
            var sosSql = GetAllSOSRecordsSqlForTransaction(poStransactionid);
            var data = Execute(sosSql, "TransactionItem");            
            foreach (DataRow dateRow in data.Tables[0].Rows)
            {
                items.Add(_salesBuilder.GetSOSItemRecord(dateRow));
            }
        }

        /// <summary>
        /// The refund transaction has exactly three records: refund header, refund line and update
        /// time, all derived from the one header record.
        /// </summary>
        private ISalesTransaction GetRefundsTransactionsFor(SalesItemRecord headerRecord)
        {
            return new SalesTransaction(
                new List<SalesItemRecord>
                {
                    _salesBuilder.GetRefundsHeaderRecord(headerRecord),
                    _salesBuilder.GetRefundsRecord(headerRecord),
                    _salesBuilder.GetUpdatetimeRecord(headerRecord)
                });
        }
    }


    /// <summary>
    /// Each select in a list returns the same columns in the same order so the list can be joined
    /// with UNION. DispayOrder and the type letter mark the source: 0/H header, 1/I item, 2/F
    /// voucher, 9/F payment and 99/S service time.
    /// </summary>
    public class SqlStringConstants
    {
        /// <summary>
        /// Filled in two passes. GetSOSSql fills {0} with the subtype name, {1} with a timestamp
        /// expression, and {2} with SOSWhereSql. The {0} inside that where clause survives the
        /// first pass, because format arguments are not parsed again, and is filled with the order
        /// id when the statements are joined. Product_Code carries the formatted timestamp and
        /// SubType says which one.
        /// </summary>
        private const string SOSSql = @"SELECT 99 as DispayOrder, 'S' as type , Order_Header.Status , 0 as Seq_No ,Order_Header.Delivery_Price , 0 as Price , Order_Header.Total_Price_tormenex as Price_exc_delivery , Order_Header.discount_price_tormenex as discount , iif(Order_Header.Brand_Flag = 'K', Order_Header.store_id_TORMENEX, Order_Header.store_id_pizza) as Store_id , iif(Order_Header.Brand_Flag = 'K', Order_Header.Date_To_store_TORMENEX, Order_Header.Date_To_store_pizza) as Date_To_store , iif(Order_Header.Brand_Flag = 'K', Order_Header.store_order_ref_TORMENEX, Order_Header.store_order_ref_pizza) as store_order_ref , 0 as Unit , Order_Header.Customer_id , iif(rider.rider_id is null, Order_Header.User_Id, rider.rider_id) as User_id , Order_Header.order_id , Order_Header.date_delivery as date_order , '{0}' as SubType, Order_Header.Payment_type , Rider.Rider_Name as User_Name , Format({1}, 'yyyy-MM-dd hh:MM:SS') as Product_Code , 0 as Product_Id , Order_Header.last_Update as LastUpdate , null as Date_Refund , '' as Refund_Type     FROM Order_Header LEFT join (Refund LEFT join Rider on rider.Rider_Id = refund.Rider_Id) on refund.Order_Id = Order_Header.Order_Id {2}";
        private const string SOSWhereSql = @"    where Order_Header.Order_Id = {0}";

        public const string CashierCloseOut = "select Rider_Id, Rider_Code, Rider_Name, Store_ID, Date_In, Date_Out from Rider where Date_Out > Date_In and status='O' and Date_in > #{0}#";
        public const string DrawerLoan = "select Refund.Rider_Id, Refund.Refund_Id, Rider.Rider_Name, Refund.Refund_Type, Refund.Date_Refund, Refund.MO_Refund from Rider inner join Refund on Refund.Rider_Id = Rider.Rider_Id Where Refund.Date_Refund > #{0}# and Refund.Refund_Type='F' ";
        public const string DrawerBleed = "select Refund.Rider_Id, Refund.Refund_Id, Rider.Rider_Name, Refund.Refund_Type, Refund.Date_Refund, Refund.MO_Refund from Rider inner join Refund on Refund.Rider_Id = Rider.Rider_Id Where Refund.Date_Refund > #{0}# and Refund.Refund_Type='B' ";

        /// <summary>
        /// User_id and User_Name come from the rider linked through a refund when one exists, and
        /// otherwise from the order's own user. LastUpdate is the later of the refund date and the
        /// order's last update.
        /// </summary>
        public static string BaseHeaderSql = @"SELECT 0 as DispayOrder, 'H' as type , Order_Header.Status , 0 as Seq_No , null as OrderType , null as MenuType ,Order_Header.Delivery_Price , Order_Header.Total_Price as Price , Order_Header.Total_Price_tormenex as Price_exc_delivery , Order_Header.discount_price_tormenex as discount , iif(Order_Header.Brand_Flag = 'K', Order_Header.store_id_TORMENEX, Order_Header.store_id_pizza) as Store_id , iif(Order_Header.Brand_Flag = 'K', Order_Header.Date_To_store_TORMENEX, Order_Header.Date_To_store_pizza) as Date_To_store , iif(Order_Header.Brand_Flag = 'K', Order_Header.store_order_ref_TORMENEX, Order_Header.store_order_ref_pizza) as store_order_ref , 0 as Unit , Order_Header.Customer_id , iif(rider.rider_id is null, Order_Header.User_Id, rider.rider_id) as User_id ,Order_Header.order_id ,Order_Header.date_delivery as date_order,null as SubType,Order_Header.Payment_type , iif(rider.rider_id is null, CSC_User.User_Surname + ', ' + CSC_User.User_Name, Rider.Rider_Name) as User_Name , '' as Product_Code, 0 as Product_Id , iif(refund.date_refund is null, Order_Header.last_Update, iif(refund.date_refund < Order_Header.last_Update, Order_Header.last_Update, refund.date_refund)) as LastUpdate , null as Date_Refund , '' as Refund_Type     FROM (Order_Header INNER JOIN CSC_User ON Order_Header.User_Id = CSC_User.User_Id) LEFT join (Refund LEFT join Rider on rider.Rider_Id = refund.Rider_Id) on refund.Order_Id = Order_Header.Order_Id ";
        /// <summary>
        /// Static fields are initialised in textual order, so BaseHeaderSql must stay above
        /// HeaderSql and AllHeadersSql. Otherwise they would be built from null and hold only their
        /// where clauses.
        /// </summary>
        public static string HeaderSql = BaseHeaderSql + @" where Order_Header.Order_Id = {0}";
        /// <summary>
        /// The date filter uses the stored Order_Header.Last_Update and not the LastUpdate column
        /// computed in the select. A refund dated after the last update does not by itself bring an
        /// order back in.
        /// </summary>
        public static string AllHeadersSql = BaseHeaderSql + @" where Order_Header.Last_Update > #{0}# AND Order_Header.Status IN ('C', 'X')";
        
        /// <summary>
        /// Brand_Flag 'K' selects the TORMENEX store, date and reference columns, and any other
        /// value selects the pizza ones. The Sort filter keeps items with no menu row, or with Sort
        /// 1, so one menu entry per PLU is joined.
        /// </summary>
        public static string ItemsSql = @"SELECT 1 as DispayOrder, 'I' as type , Order_Header.Status , Order_Detail.Seq_No as Seq_No , Order_Detail.Type as OrderType , Order_Detail.Menu_Type as MenuType ,Order_Header.Delivery_Price ,order_detail.Price as Price , Order_Header.Total_Price_tormenex as Price_exc_delivery , Order_Header.discount_price_tormenex as discount , iif(Order_Header.Brand_Flag = 'K', Order_Header.store_id_TORMENEX, Order_Header.store_id_pizza) as Store_id , iif(Order_Header.Brand_Flag = 'K', Order_Header.Date_To_store_TORMENEX, Order_Header.Date_To_store_pizza) as Date_To_store , iif(Order_Header.Brand_Flag = 'K', Order_Header.store_order_ref_TORMENEX, Order_Header.store_order_ref_pizza) as store_order_ref , Order_Detail.Unit , Order_Header.Customer_id , iif(rider.rider_id is null, Order_Header.User_Id, rider.rider_id) as User_id ,Order_Header.order_id  ,Order_Header.date_delivery as date_order,null as SubType, Order_Header.Payment_type ,Rider.Rider_Name as User_Name, Order_Detail.Product_Id as Product_Code, TORMENEXMenu.Obrerix_id as Product_Id , Order_Header.last_Update as LastUpdate , null as Date_Refund , '' as Refund_Type    FROM ((Order_Detail  LEFT JOIN (Order_Header LEFT join (Refund LEFT join Rider on rider.Rider_Id = refund.Rider_Id) on refund.Order_Id = Order_Header.Order_Id) ON Order_Detail.Order_Id = Order_Header.Order_Id)  LEFT JOIN Product_Par ON Product_Par.Product_Code = Order_Detail.Product_ID AND Product_Par.Version_No = Order_Detail.Version_No)  LEFT JOIN TORMENEXMenu ON TORMENEXMenu.Version_No = Product_Par.Version_No AND TORMENEXMenu.PLU = Product_Par.PLU_Num   where Order_Header.Order_Id = {0}  AND IIF(TORMENEXMenu.Sort is null, 1, TORMENEXMenu.Sort) = 1 ";
        /// <summary>
        /// One row per order carrying the order's payment type as its PLU code and the order total
        /// as price. CreateSalesTransactions treats this row as the payment that vouchers are
        /// netted against.
        /// </summary>
        public static string FinancialSql = @"SELECT 9 as DispayOrder, 'F' as Type , Order_Header.Status , 0 as Seq_No , null as OrderType , null as MenuType ,Order_Header.Delivery_Price , Order_Header.Total_Price as Price , Order_Header.Total_Price_tormenex as Price_exc_delivery , Order_Header.discount_price_tormenex as discount  , iif(Order_Header.Brand_Flag = 'K', Order_Header.store_id_TORMENEX, Order_Header.store_id_pizza) as Store_id , iif(Order_Header.Brand_Flag = 'K', Order_Header.Date_To_store_TORMENEX, Order_Header.Date_To_store_pizza) as Date_To_store , iif(Order_Header.Brand_Flag = 'K', Order_Header.store_order_ref_TORMENEX, Order_Header.store_order_ref_pizza) as store_order_ref  , 0 as Unit  , Order_Header.Customer_id  ,  iif(rider.rider_id is null, Order_Header.User_Id, rider.rider_id) as User_id  , Order_Header.order_id  , Order_Header.date_delivery as date_order, 'Payment' as SubType , Order_Header.Payment_type, Rider.Rider_Name as User_Name, Order_Header.Payment_Type as Product_Code, 0 as Product_Id , Order_Header.last_Update as LastUpdate , null as Date_Refund , '' as Refund_Type     FROM Order_Header LEFT join (Refund LEFT join Rider on rider.Rider_Id = refund.Rider_Id) on refund.Order_Id = Order_Header.Order_Id     WHERE (((Order_Header.order_id)={0}))";
        /// <summary>
        /// Must stay declared above VoucherSql, whose initialiser concatenates it. It is also the
        /// value CreateSalesTransactions uses to tell voucher payments apart.
        /// </summary>
        public static string VoucherPluCode = "VOUCHER";
        public static string VoucherExcessPluCode = "Voucher Excess";
        public static string VoucherSql = @"SELECT 2 as DispayOrder, 'F' as Type , Order_Header.Status , 0 as Seq_No , null as OrderType , null as MenuType ,Order_Header.Delivery_Price  ,Order_Voucher.Amount_tormenex as Price , Order_Header.Total_Price_tormenex as Price_exc_delivery , Order_Header.discount_price_tormenex as discount  , iif(Order_Header.Brand_Flag = 'K', Order_Header.store_id_TORMENEX, Order_Header.store_id_pizza) as Store_id , iif(Order_Header.Brand_Flag = 'K', Order_Header.Date_To_store_TORMENEX, Order_Header.Date_To_store_pizza) as Date_To_store , iif(Order_Header.Brand_Flag = 'K', Order_Header.store_order_ref_TORMENEX, Order_Header.store_order_ref_pizza) as store_order_ref  ,Order_Voucher.unit as Unit  , Order_Header.Customer_id  , iif(rider.rider_id is null, Order_Header.User_Id, rider.rider_id) as User_id  , Order_Header.order_id  , Order_Header.date_delivery as date_order, 'Payment' as SubType , Order_Header.Payment_type, Rider.Rider_Name as User_Name, '" + VoucherPluCode + @"' as Product_Code, Order_Voucher.Voucher_Id as Product_Id , Order_Header.last_Update as LastUpdate , null as Date_Refund , '' as Refund_Type  FROM Order_Voucher INNER JOIN (Order_Header LEFT join (Refund LEFT join Rider on rider.Rider_Id = refund.Rider_Id)    on refund.Order_Id = Order_Header.Order_Id) ON Order_Voucher.Order_Id = Order_Header.Order_Id  WHERE (((Order_Header.order_id)={0}))";
        /// <summary>
        /// The four selects unioned per order by GetTransactionFor. It is declared after all four
        /// strings so none of them is still null when the list is built.
        /// </summary>
        public static List<string> SqlStatement = new List<string>
        {ItemsSql, HeaderSql, FinancialSql, VoucherSql};

        enum SOSTypes
        {
            DateTalk,
            DateMenu,
            DateOrder,
            DateToStore,
            DateLeave,
            DateReturn,
            DateDelivery
        };

        /// <summary>
        /// Each case inserts a literal subtype name and the matching Order_Header timestamp
        /// expression. The Brand_Flag 'K' choice for the store and leave times mirrors the other
        /// selects. The default empty string is not produced by any entry of SqlSOSStatement.
        /// </summary>
        private static string GetSOSSql(SOSTypes type)
        {
            switch (type)
            {
                case SOSTypes.DateTalk: return string.Format(SOSSql, "DateTalk", "Order_Header.Date_Talk", SOSWhereSql);
                case SOSTypes.DateMenu: return string.Format(SOSSql, "DateMenu", "Order_Header.Date_Menu", SOSWhereSql);
                case SOSTypes.DateOrder: return string.Format(SOSSql, "DateOrder", "Order_Header.Date_Order", SOSWhereSql);
                case SOSTypes.DateToStore: return string.Format(SOSSql, "DateToStore", @" iif(Order_Header.Brand_Flag = 'K', Order_Header.Date_To_store_TORMENEX, Order_Header.Date_To_store_pizza) ", SOSWhereSql);
                case SOSTypes.DateLeave: return string.Format(SOSSql, "DateLeave", @" iif(Order_Header.Brand_Flag = 'K', Order_Header.Date_Leave_TORMENEX, Order_Header.Date_Leave_pizza) ", SOSWhereSql);
                case SOSTypes.DateReturn: return string.Format(SOSSql, "DateReturn", " Order_Header.Date_Return ", SOSWhereSql);
                case SOSTypes.DateDelivery: return string.Format(SOSSql, "DateDelivery", " Order_Header.Date_Delivery ", SOSWhereSql);
                default: return string.Empty;
            }
        }

        /// <summary>
        /// One select per SOSTypes value, seven in all. Each select returns the timestamp row for
        /// one order once the id is formatted in.
        /// </summary>
        public static List<string> SqlSOSStatement = new List<string>
        {
            GetSOSSql(SOSTypes.DateTalk),
            GetSOSSql(SOSTypes.DateMenu),
            GetSOSSql(SOSTypes.DateOrder),
            GetSOSSql(SOSTypes.DateToStore),
            GetSOSSql(SOSTypes.DateLeave),
            GetSOSSql(SOSTypes.DateReturn),
            GetSOSSql(SOSTypes.DateDelivery)
        };
    }
}
