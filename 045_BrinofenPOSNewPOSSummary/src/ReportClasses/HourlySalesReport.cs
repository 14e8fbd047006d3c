using System.Text.RegularExpressions;

namespace Brinofen.POS.NewPOSSummary.ReportClasses
{
	using System;
	using System.Collections.Generic;
	using System.Data.SqlClient;
	using System.Globalization;
	using System.Threading;
	using System.Xml;
	using System.Xml.Serialization;
	using BusinessObjects;
	using BusinessObjects.HourlySales;
	using RENVATEC.Utilities;
	using Common.Exceptions;
	using Brinofen.BusinessObjects.LiveLink;
	using Services;
	using Services.Interface;

	public class HourlySalesReport : INewReport
	{
		#region private members

		private string _xmlFileName;
		private int _transactionVersion = 0;
		private int _entityId;
		private int _registerId;

		private readonly ISalesMainService _salesMainService = new SalesMainService();

		#endregion private members

		#region Constructors

		public HourlySalesReport(string xmlFileName)
		{
            _xmlFileName = xmlFileName;
		}

		#endregion Constructors

		#region IReport Implementation

		public int EntityId
		{
			get
			{
				return _entityId;
			}

			set
			{
				_entityId = value;
			}
		}

		public int RegisterId
		{
			get
			{
				return _registerId;
			}
		}

		public int AddSummaryReport(Func<string, SalesServiceType> getServiceType)
		{
			var summaryXMLFile = ParseReport();
            
			if (summaryXMLFile != null)
			{
				// requestDate must be exactly eight digits in yyyyMMdd form, or ParseExact throws.
				DateTime businessDay = DateTime.ParseExact(summaryXMLFile.requestDate, "yyyyMMdd", CultureInfo.InvariantCulture);
				// Business days before the configured cutoff reject the whole file before any POS
				// is processed.
				if (businessDay < Convert.ToDateTime(NewPOSSummaryConfiguration.NewPOSSummaryDoNotProcessBefore))
				{
					throw new Exception(string.Format("New POS Businessday is earlier than {0}", NewPOSSummaryConfiguration.NewPOSSummaryDoNotProcessBefore));
				}

				foreach (ResponsePOS responsePOS in summaryXMLFile.POS)
				{
					try
					{
						// Get RegisterId
					    if (int.TryParse(Regex.Match(responsePOS.id, @"\d+").Value , out _registerId))
                        {
                            ProcessHourlySummary(responsePOS, businessDay);
                        }
						
					}
					catch (Exception exception)
					{
						// Errors for one POS are logged so the other POS entries in the file are
						// still processed. The method then returns 0 either way.
						MxLogger.LogError(MxLogger.LogCategory.NewPOSSummary, "Exception occurred transferring Hourly sales summary records for EntityID:[{0}]. POS: {1} Exception: {2}", _entityId, responsePOS.id, exception.ToString());
					}

					// A configured pause is made after each POS, including the one that failed.
					Thread.Sleep(NewPOSSummaryConfiguration.NewPOSSummaryTransactionProcessDelay);
				}
			}

			return 0;
		}

		#endregion IReport Implementation

		#region HourlySales helpers

		/// <summary>
		/// Parse the data from new POS serialized xml file into new POS response that is passed off to have its data transfered to sales_main
		/// </summary>
		/// <returns> it the Hourly sales with data in it</returns>
		private Response ParseReport()
		{
			// If the root element is not named Response, this empty object is returned. Its POS
			// array is null, so the loop in AddSummaryReport would throw.
			Response hourlySales = new Response();
			try
			{
				XmlDocument xml = new XmlDocument();
				xml.Load(_xmlFileName);

				XmlNamespaceManager nsmgr = new XmlNamespaceManager(xml.NameTable);
			    if (xml.DocumentElement == null)
			    {
			        throw new XmlFileProcessException("Invalid XML document - missing HourlySales root element",_xmlFileName);
			    }
				// The root's own namespace is bound to "d" so the XPath query matches whether or
				// not the file declares a default namespace.
				nsmgr.AddNamespace("d", xml.DocumentElement.NamespaceURI);

				if (xml.DocumentElement.Name == "Response")
				{
					XmlNodeList nodes = xml.SelectNodes("//d:Response", nsmgr);
					if (nodes == null)
					{
						throw new XmlFileProcessException("Invalid XML document - No Response Nodes",_xmlFileName);
					}

					XmlSerializer y = new XmlSerializer(typeof(Response));
					if (nodes.Count > 0)
					{
						using (XmlNodeReader reader = new XmlNodeReader(nodes.Item(0)))
						{
							hourlySales = (Response)y.Deserialize(reader);
						}
					}
				}
			}
			catch (Exception e)
			{
				// Every load, namespace or deserialise failure is wrapped with the file name. This
				// includes the exceptions thrown just above.
				throw new XmlFileProcessException(string.Format("Failed to open Hourly sales xml file [{0}].", _xmlFileName),_xmlFileName, e);
			}

			return hourlySales;
		}

		/// <summary>
		/// Does a UPSERT on the xml to sales_main table
		/// </summary>
		/// <param name="responsePOS">containing the information for a business day a pos(pod) and all the itmes sold</param>
		/// <param name="businessDay"></param>
		private void ProcessHourlySummary(ResponsePOS responsePOS, DateTime businessDay)
		{
			if (responsePOS.StoreTotal != null)
			{
				int sequenceNo = 1;	
                
				foreach (var storeTotalSales in responsePOS.StoreTotal)
				{
					try
					{
						List<Sales> deleteSalesList = new List<Sales>();
						List<Sales> salesEntityList = new List<Sales>();
						// Reset for each segment, so a segment with no earlier header is written
						// as version 0.
						_transactionVersion = 0;
						long routerTime, transactionId;
						
                        // The segment's transaction id is the POS business day, segment id and
                        // register id written one after another and parsed as a number, so the
                        // same segment always maps to the same id. The same value is also used as
                        // the router time.
                        routerTime = transactionId = NewReports.CreateTransactionId(responsePOS.businessDay, storeTotalSales.id, _registerId);
						
						Sales lastTransactionHeader = Brinofen.Services.LiveLink.SalesMainService.GetLastTransactionHeader(_entityId, businessDay, _registerId, transactionId, null);
						if (lastTransactionHeader != null)
						{
							// If the stored header's amount equals the segment's net amount, the
							// segment has not changed since the last import, so it is skipped. The
							// sequence counter still advances so the last-segment test below stays
							// aligned with the array position.
							if (lastTransactionHeader.PollAmount == storeTotalSales.netAmount)
							{
								sequenceNo++;
								continue;
							}

							// Otherwise the previously stored records are fetched and negated. The
							// new records get the next version after the reversed ones. This
							// assumes the lookup returns at least one record whenever a header
							// exists; an empty list throws here and is caught below.
							deleteSalesList = NewReports.GetReverseTransaction(_entityId, businessDay, _registerId, transactionId, lastTransactionHeader.TransactionVersion);
							_transactionVersion = deleteSalesList[0].TransactionVersion + 1;
						}

						Check checkInfo = new Check(_entityId, businessDay, _registerId, transactionId, routerTime, responsePOS.openedDate, 0, string.Empty);
                        // Every segment except the last is imported as it is. The last segment is
                        // imported only once the POS status is CLOSED. Otherwise the list stays
                        // empty, and only a reversal, if any, is sent.
                        if (sequenceNo < responsePOS.StoreTotal.Length)
                        {
                            salesEntityList.AddRange(ToSalesMain(checkInfo, storeTotalSales));
                        }
                        else if(responsePOS.status == StoreTotalSalesStatus.CLOSED)
                        {
                            salesEntityList.AddRange(ToSalesMain(checkInfo, storeTotalSales));
                        }
                        sequenceNo++;

                        // needs to be sent in this order so that we don't have to update the service modifier sales record
                        if (deleteSalesList.Count > 0)
                        {
							_salesMainService.Insert(deleteSalesList, salesEntityList);
                        }
                        else
                        {
							_salesMainService.Insert(salesEntityList);
                        }
					}
					catch (Exception exception)
					{
						// A failure in one segment is logged and skipped, so the remaining
						// segments are still processed.
						MxLogger.LogError(MxLogger.LogCategory.NewPOSSummary, "Exception occurred processing Hourly sales summary records for EntityID:[{0}]. POS: {1} , BusinessDay {2} , Segment {3} Exception: {4}", _entityId, responsePOS.id, businessDay, storeTotalSales.id, exception.ToString());
					}
				}
			}
		}

		/// <summary>
		/// Tranfer data from POS xml to SalesCheckEntityBase. At the moment this is written for 1 detail record per header used for hourly sales polling.
		/// </summary>
		/// <param name="checkInfo">containing the information for a business day a pos(pod) and all the itmes sold</param>
		/// <param name="totalSales">containing the item information for a sales record</param>
		/// <returns>An initialized sales entity.</returns>
		private List<Sales> ToSalesMain(Check checkInfo, StoreTotalSales totalSales)
		{
			List<Sales> salesList = new List<Sales>();

			// stored sequence	
			int sequenceNo = 0;

			// Record order is header, then product and discount lines, then one tax line.
			// sequenceNo is shared by reference so the numbers run on without gaps across those
			// lines.
			salesList.Add(AddHeader(checkInfo, totalSales.netAmount));

			if (totalSales.Product != null)
			{
                salesList.AddRange(AddMenuItems(totalSales.Product, checkInfo, ref sequenceNo));
			}

			salesList.Add(AddTax(totalSales.productTaxAmount, checkInfo, ref sequenceNo));

			return salesList;
		}

		/// <summary>
		/// Adds a header item for a total sales of a POD for a segment
		/// </summary>
		/// <param name="checkInfo">containing the information for a business day a pos(pod)</param>
		/// <param name="pollAmount">the total sales amount of the segment</param>
		/// <returns>An initialized sales entity with header item data in it.</returns>
		private Sales AddHeader(Check checkInfo, decimal pollAmount)
		{
			// There is one header per segment with a poll count of 1. It carries the segment's net
			// amount, which is the value later compared to detect a changed segment.
			Sales item = new Sales(
				Int64.MinValue,																		//SalesId
				NewReports.GetRecordType(SalesRecordType.Totals),									//RecordType
				checkInfo.TransactionId,															//TransactiondId
				string.Empty,																		//TransactionalSubType
				(int)checkInfo.EntityId,															//EntityId
				checkInfo.RegisterId,																//RegisterId
				checkInfo.PollDate,																// PollDate
				1,																					//PollCount(hourly poling this is always 1)
				pollAmount,																			//PollAmount
				checkInfo.ClerkId,																	//ClerkNumber
				checkInfo.ClerkName,																//ClerkName
				string.Empty,																		//LoyaltyNumberHash
				0,																					//IsPromotionExpense(Header is always 0),
				0,																					//PromotionId
				string.Empty,																		//SoldAssetItemTypeId
				0,																					//BulkMenuItem
				0,																					//BarCodeScanned
				0,																					//DspQty
				decimal.Zero,																		//ItemTax
				String.Empty,																		//ReferenceNo
				DateTime.Now,																		//DateCreated
				string.Empty,                                                                       // CorrelationToken
				checkInfo.POSTransactionId,															// RouterTransactionId				
				_transactionVersion,																//TransactionVersion 
                string.Empty,                                                                       //ProductReferenceId
                Int64.MinValue,																		//SequenceNo(posting a header so this will be null),				
                checkInfo.BusinessDay,																//BusinessDay
                null);                                                                              //SaleAmount
			return item;
		}

		/// <summary>
		/// Adds all the products for a specified POD
		/// </summary>
		/// <param name="products">containing the item information for a sales record</param>
		/// <param name="checkInfo"> containing the information for a business day a pos(pod) and all the itmes sold</param>
		/// 
		/// <returns>returns a list of initialized sales entity's with data for a product</returns>
		private List<Sales> AddMenuItems(StoreTotalSalesProduct[] products, Check checkInfo, ref int sequenceNo)
		{
			List<Sales> salesList = new List<Sales>();
			// Each operation type on a product gives one line, plus a discount line for DISCOUNT,
			// PROMO, MANAGER and CREW.
			int tempSequenceNo = 0;

			foreach (StoreTotalSalesProduct storeTotalSalesProduct in products)
			{
				if (storeTotalSalesProduct.OperationType != null)
				{
					foreach (StoreTotalSalesProductOperationType operationType in storeTotalSalesProduct.OperationType)
					{
						// tempSequenceNo keeps this product line's number so the discount line
						// that follows can point back to it through its last sequence argument.
						tempSequenceNo = ++sequenceNo;
						double pollCount = Convert.ToDouble(operationType.PMix.qtyEatIn) + Convert.ToDouble(operationType.PMix.qtyTakeOut);
						decimal pollAmount = operationType.PMix.netAmount;
                        decimal productTaxAmount = operationType.PMix.taxAmount;
						string recordType = NewReports.GetRecordType(SalesRecordType.MenuItem);
                        string isPromotionExpense = string.Empty;
                        string transactionalSubType = FinancialRecordSubType.Sales.ToString();
                        bool addPromotionItem = false;

                        // The discount is the difference between the amounts before and after
                        // discount. If it comes out negative, the whole net amount is used in its
                        // place. For example, 5.00 before and 4.00 after gives 1.00; 3.00 before
                        // and 4.00 after gives 4.00.
                        decimal promoDiscountAmount = operationType.PMix.netBeforeDiscount - operationType.PMix.netAmount;
                        decimal promoDiscountTaxAmount = operationType.PMix.taxBeforeDiscount - operationType.PMix.taxAmount;
                        if (promoDiscountAmount < 0)
                        {
                            promoDiscountAmount = pollAmount;
                        }
                        if (promoDiscountTaxAmount < 0)
                        {
                            promoDiscountTaxAmount = productTaxAmount;
                        }
                        
						switch (operationType.operationType)
						{
							case StoreTotalSalesProductOperationTypeOperationType.DISCOUNT:
                                addPromotionItem = true;
								break;

                            // For a promotion, all product tax moves onto the discount line, and
                            // the product line carries zero tax.
                            case StoreTotalSalesProductOperationTypeOperationType.PROMO:
                                addPromotionItem = true;
                                promoDiscountTaxAmount = productTaxAmount;
                                productTaxAmount = default(decimal);
                                transactionalSubType = FinancialRecordSubType.PromotionDiscount.ToString();
                                break;

                            case StoreTotalSalesProductOperationTypeOperationType.WASTE:
                                recordType = NewReports.GetRecordType(SalesRecordType.WasteMenuItem);
                                isPromotionExpense = FinancialRecordSubType.Waste.ToString();
								break;

							case StoreTotalSalesProductOperationTypeOperationType.MANAGER:
                                addPromotionItem = true;
								break;

							case StoreTotalSalesProductOperationTypeOperationType.CREW:
                                addPromotionItem = true;
								break;

							case StoreTotalSalesProductOperationTypeOperationType.SALE:
								break;

							case StoreTotalSalesProductOperationTypeOperationType.REFUND:
								break;
						}

						// Item tax is flagged 1 only when the tax is positive; zero or a refund's
						// negative tax gives 0.
						int hasItemTax = productTaxAmount > 0 ? 1 : 0;

                        salesList.Add(new Sales(Int64.MinValue,
                                                recordType,
                                                checkInfo.TransactionId,
                                                isPromotionExpense, //transactionalsubtype
                                                checkInfo.EntityId,
                                                checkInfo.RegisterId,
                                                checkInfo.PollDate,
                                                pollCount,
                                                pollAmount,
                                                0,
                                                string.Empty, //clerkname
                                                string.Empty, //loyaltyno
                                                0, //ispromotionexpense
                                                Convert.ToInt64(storeTotalSalesProduct.id), //promotionid
                                                string.Empty, //solditemid
                                                sequenceNo, //bulkitem
                                                0, //barcode
                                                hasItemTax, //dspqty
                                                productTaxAmount, //itemtax
                                                String.Empty, //referenceno
                                                DateTime.Now, // DateCreated
                                                string.Empty, //correlation token
                                                checkInfo.POSTransactionId, //RouterTransactionId
                                                _transactionVersion, //TransactionVersion 
                                                string.Empty, //ProductReferenceId
                                                Int32.MinValue, //SequenceNo(this is initialized when inserting),                                											
                                                checkInfo.BusinessDay, //businessday)
                                                null)); //saleamount

                        if (addPromotionItem)
                        {
                            int promoSequenceNo = ++sequenceNo;

                            int hasItemTax2 = promoDiscountTaxAmount > 0 ? 1 : 0;

                            salesList.Add(new Sales(Int64.MinValue,
                                NewReports.GetRecordType(SalesRecordType.Discount),
                                checkInfo.TransactionId,
                                transactionalSubType,
                                checkInfo.EntityId,
                                checkInfo.RegisterId,
                                checkInfo.PollDate,
                                pollCount,
                                promoDiscountAmount * -1,
                                0, //clerkid
                                string.Empty, //clerkname
                                string.Empty, //loyaltyno 
                                0, //ispromotionexpense
                                0, //promotionid
                                operationType.operationType.ToString(), //solditemid
                                promoSequenceNo,
                                0, //barcode
                                hasItemTax2,
                                promoDiscountTaxAmount, //itemtax
                                String.Empty, //referenceno
                                DateTime.Now, // DateCreated
                                string.Empty, //correlation token
                                checkInfo.POSTransactionId, //RouterTransactionId
                                _transactionVersion, //TransactionVersion 
                                string.Empty, //ProductReferenceId
                                tempSequenceNo, //TypeSequenceNo
                                checkInfo.BusinessDay, //Business Day
                                null)); //Sales Amount
                        }
					}
				}
			}

			return salesList;
		}

		/// <summary>
		/// Return only tax
		/// </summary>
		/// <param name="taxAmount"> containing the tax information for the specified date</param>
		/// <param name="checkInfo"> containing the information for a business day a pos(pod) and all the itmes sold</param>
        /// <param name="sequenceNo">Sequence No for the transaction</param>
        /// <returns></returns>
		private Sales AddTax(decimal taxAmount, Check checkInfo, ref int sequenceNo)
		{
			return new Sales(Int64.MinValue,                                                    // SalesId
                NewReports.GetRecordType(SalesRecordType.Discount),                                                            // RecordType
				checkInfo.TransactionId,                                                        // TransactionId
                FinancialRecordSubType.Tax.ToString(),                                          // TransactionalSubType
				checkInfo.EntityId,                                                             // EntityId
				checkInfo.RegisterId,                                                           // RegisterId
				checkInfo.PollDate,                                                             // PollDate
				1,                                                                              // PollCount
				taxAmount,                                                                      // PollAmount
				0,                                                                              // ClerkNumber
				string.Empty,                                                                   // ClerkName
				string.Empty,                                                                   //LoyaltyNumberHash
                0,                                                                              // IsPromotionExpense(Header is always 0),
				0,                                                                              // PromotionId
				string.Empty,                                                                   // SoldItemTypeId of the item soldassetitemtypeid
                ++sequenceNo,                                                                                    // bulkmenuitem
				0,                                                                              // BarCodeScanned
				0,                                                                              // DspQty
				decimal.Zero,                                                                   // ITEM TAX/ VAT
				String.Empty,                                                                   // ReferenceNo
				DateTime.Now,                                                                   // DateCreated
				FinancialRecordSubType.Tax.ToString(),                                          // CorrelationToken
				checkInfo.POSTransactionId,                                                     // RouterTransactionId
				_transactionVersion,                                                            // TransactionVersion 
                string.Empty,                                                                   //ProductReferenceId
                Int64.MinValue,                                                                 // TypeSequenceNo(this is initialized when inserting),                                                                                                                                                    
                checkInfo.BusinessDay,                                                          //@businessday datetime,
                null);                                                                          //SaleAmount
		}

		#endregion HourlySales helpers
	}
}
