/*
 * Reads one Radiant summary export and records its contents. Operators missing locally become
 * local users, and item, tender, discount, coupon and tax ids are saved as LiveLink mappings. When
 * configured, operator statistics and labor punches go to their own processing methods. The
 * constructor only stores the file name and entity id; all reading happens in ProcessExport, whose
 * false result makes RadiantRPOS move the file, or a merged set of parts, to Error.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using RENVATEC.Utilities;
using Brinofen.POS.Common;
using Brinofen.POS.RPOS.SumToThirdParty;
using Brinofen.Services.LiveLink;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.POS.RPOS
{
    public class SumToThirdPartyXML
    {
        private RadiantDocument SumToThirdParty { get; set; }
        private int EntityId { get; set; }
        private string FileName { get; set; }

        /// <summary>
        /// Constructor for SumToThirdParty class
        /// 
        /// do mapping from radiant export xml file to Invoventage SumToThirdParty.
        /// </summary>
        public SumToThirdPartyXML(string fileName)
        {
            FileName = fileName;
            // Nothing is read here, so a bad file only shows up when ProcessExport runs.
            EntityId = StoreInfoService.GetEntityId();
            
        }

        /**
	  * Process radiant transaction file exports to EI.
	  * @return bool Return true when one exports are proceed success
	  */
        public bool ProcessExport()
        {
            // An invalid entity counts as failure here, which sends the file to Error instead of
            // Archive.
            if (EntityId <= 0)
            {
                MxLogger.LogError(MxLogger.LogCategory.Exceptions, "Invalid Entity Id.");
                return false;
            }
            
            try
            {
                using (StreamReader sr = new StreamReader(FileName))
                {
                    XmlSerializer stermDeserialier = new XmlSerializer(typeof(RadiantDocument));
                    SumToThirdParty = (RadiantDocument)stermDeserialier.Deserialize(sr);
                    sr.Close();
                }
            }
            catch (Exception ex)
            {
                POSHelper.OnError(EntityId, "Transaction Export File Error",
                    string.Format("Failed to open transaction export xml file [{0}]. Exception: {1}", FileName, ex),
                    string.Empty);
                // Read or format errors return false before any user or mapping is saved.
                return false;
            }

            // An empty deserialization result counts as success, and the file is archived.
            if (SumToThirdParty == null)
                return true;

            // Operators are added only when RPOSAddOperatorToLocalUser is set. Each one has its
            // own try block, so one bad operator neither stops the rest nor fails the file.
            if (SumToThirdParty.ActiveOperator != null && RPOSConfiguration.RPOSAddOperatorToLocalUser)
            {
                foreach (var activeOperator in SumToThirdParty.ActiveOperator)
                {
                    try
                    {
                        // OperatorId serves as the POS id lookup key and, parsed with long.Parse,
                        // as two numeric ids, so a non-numeric id throws and is logged by the
                        // catch below. The user name joins first and last names with a dot: first
                        // name A and last name B give A.B.
                        if (LocalUserService.GetUserByPosid(activeOperator.OperatorId) == null)
                        {
                            LocalUserService.InsertLocalUsers(long.Parse(activeOperator.OperatorId),
                                string.Format("{0}.{1}", activeOperator.OperatorFirstName,
                                activeOperator.OperatorLastName), RPOSConfiguration.RPOSLocalUserPassword,
                                EntityId, activeOperator.OperatorFirstName,
                                activeOperator.OperatorLastName,
                                activeOperator.OperatorId,
                                long.Parse(activeOperator.OperatorId),
                                activeOperator.OperatorId, null);
                        }
                    }
                    catch (Exception ex)
                    {
                        POSHelper.OnError(EntityId, "Fail to Load Active Operator",
                            string.Format("Fail to Load Active Operator to Local database. Exception: {0}", ex),
                            string.Empty);
                    }
                }
            }
            
            if (SumToThirdParty.SalesByItemTran != null && SumToThirdParty.SalesByItemTran.Length > 0)
            {
                // Every item row is saved with no duplicate check, so an id repeated in the file
                // is saved once per row.
                foreach (var salesItem in SumToThirdParty.SalesByItemTran)
                {
                    LiveLinkMappingService.SaveMapping(MappingType.Product.ToString(), 
                        salesItem.SalesItemId, salesItem.SalesItemDescription, salesItem.SalesItemType);
                }
            }

            // This tracks ids already saved in the current section, so each tender, discount,
            // coupon or tax id is saved once per file. It is cleared between sections so that an
            // id seen as a tender does not suppress the same id as a discount.
            Dictionary<string, string> mappingList = new Dictionary<string, string>();
            mappingList.Clear();
            
            if (SumToThirdParty.MoniesByMopEmployeeShift != null && SumToThirdParty.MoniesByMopEmployeeShift.Length > 0)
            {
                foreach (var monetary in SumToThirdParty.MoniesByMopEmployeeShift)
                {
                    if (!mappingList.ContainsKey(monetary.MopId))
                    {
                        LiveLinkMappingService.SaveMapping(MappingType.Tender.ToString(), monetary.MopId,
                            monetary.MopDescription, monetary.MopType);
                        mappingList.Add(monetary.MopId, monetary.MopDescription);
                    }
                }
            }

            mappingList.Clear();

            if (SumToThirdParty.DiscountByEmployeeShift != null && SumToThirdParty.DiscountByEmployeeShift.Length > 0)
            {
                foreach (var discount in SumToThirdParty.DiscountByEmployeeShift)
                {
                    if (!mappingList.ContainsKey(discount.DiscountId))
                    {
                        LiveLinkMappingService.SaveMapping(MappingType.Discount.ToString(), discount.DiscountId,
                            discount.DiscountDescription, "Discount");
                        mappingList.Add(discount.DiscountId, discount.DiscountDescription);
                    }
                }
            }

            mappingList.Clear();

            if (SumToThirdParty.CouponByEmployeeShift != null && SumToThirdParty.CouponByEmployeeShift.Length > 0)
            {
                foreach (var coupon in SumToThirdParty.CouponByEmployeeShift)
                {
                    if (!mappingList.ContainsKey(coupon.CouponId))
                    {
                        LiveLinkMappingService.SaveMapping(MappingType.Coupon.ToString(), coupon.CouponId,
                            coupon.CouponDescription, "Coupon");
                        mappingList.Add(coupon.CouponId, coupon.CouponDescription);
                    }
                }
            }

            mappingList.Clear();

            if (SumToThirdParty.TaxByEmployeeShift != null && SumToThirdParty.TaxByEmployeeShift.Length > 0)
            {
                foreach (var tax in SumToThirdParty.TaxByEmployeeShift)
                {
                    // Taxes with a null or empty description are skipped and their id is not
                    // recorded, so a later row with the same id and a description can still be
                    // saved.
                    if (!string.IsNullOrEmpty(tax.TaxDescription) && !mappingList.ContainsKey(tax.TaxId))
                    {
                        LiveLinkMappingService.SaveMapping(MappingType.Tax.ToString(), tax.TaxId, tax.TaxDescription,
                            "Tax");
                        mappingList.Add(tax.TaxId, tax.TaxDescription);
                    }
                }
            }

            // When RPOSCashierCloseFromSumToThirdParty is set, each operator statistics row
            // receives every section of the file, and any of those sections may be null.
            if (SumToThirdParty.OperStatsByEmployeeShift != null 
                && RPOSConfiguration.RPOSCashierCloseFromSumToThirdParty)
            {
                foreach (var operStats in SumToThirdParty.OperStatsByEmployeeShift)
                {
                    operStats.ProcessOperatorStatus(SumToThirdParty.DiscountByEmployeeShift,
                        SumToThirdParty.CouponByEmployeeShift, SumToThirdParty.TaxByEmployeeShift,
                        SumToThirdParty.MoniesByMopEmployeeShift, SumToThirdParty.DrawerEventByMopEmployeeShift, SumToThirdParty.SalesByItemTran);
                }
            }

            // Punches are nested: each LaborPunch entry holds its own Punch array, and entries
            // with none are skipped.
            if (SumToThirdParty.LaborPunch != null && RPOSConfiguration.RPOSProcessPunchFromSumToThirdParty)
            {
                foreach (var punchShift in SumToThirdParty.LaborPunch)
                {
                    if (punchShift.Punch != null)
                    {
                        foreach(var punch in punchShift.Punch)
                        {
                            punch.ProcessPunch();
                        }
                    }
                }
            }

            // Once the file is read, the result is true however many operators failed to load.
            return true;
        }
    }    
}
