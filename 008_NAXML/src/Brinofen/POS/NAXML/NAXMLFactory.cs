/*
 * Converts each kind of POS event into a SalesList by handing it to the matching converter class
 * with the entity id. Sale, refund and void events always go to NAXMLSales. Financial and other
 * events are converted only outside training mode. Maintenance audit events always produce null.
 */
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.POS.NAXML
{
    public class NAXMLFactory
    {
        public static SalesList GetSalesList(SaleEvent saleEvent, int entityId)
        {
            NAXMLSales naxmlSales = new NAXMLSales(saleEvent, entityId);
            return naxmlSales.GetSalesList();
        }

        public static SalesList GetSalesList(RefundEvent refundEvent, int entityId)
        {
            NAXMLSales naxmlSales = new NAXMLSales(refundEvent, entityId);
            return naxmlSales.GetSalesList();
        }

        public static SalesList GetSalesList(VoidEvent voidEvent, int entityId)
        {
            NAXMLSales naxmlSales = new NAXMLSales(voidEvent, entityId);
            return naxmlSales.GetSalesList();
        }

        public static SalesList GetSalesList(FinancialEvent financialEvent, int entityId)
        {
            // A financial event whose training flag is anything but no returns null, so the caller
            // gets no rows rather than an empty list.
            if (financialEvent.TrainingModeFlag.value == yesNo.no)
            {
                NAXMLFinancialEvent naxmlFinancialEvent = new NAXMLFinancialEvent(financialEvent, entityId);
                return naxmlFinancialEvent.GetSalesList();
            }
            else return null;
        }

        public static SalesList GetSalesList(OtherEvent otherEvent, int entityId)
        {

            if (otherEvent.TrainingModeFlag.value == yesNo.no)
            {
                NAXMLControlInfo naxmlOtherEvent = new NAXMLControlInfo(otherEvent, entityId);
                return naxmlOtherEvent.GetSalesList();
            }
            else return null;
        }

        public static SalesList GetSalesList(MaintenanceAuditEvent maintenanceAuditEvent, int entityId)
        {
            // Maintenance audit events yield no rows.
            return null;
        }
    }
}
