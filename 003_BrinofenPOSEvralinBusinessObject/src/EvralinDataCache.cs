using System;
using System.Xml;
using Brinofen.Common.Data;

namespace Brinofen.POS.Evralin.BusinessObjects
{
    /// <summary>
    /// The lookup lists of one Evralin export (employees, menu items, discounts, break types and
    /// payment types), read from the export's root element, and the time of the day's first event:
    /// the earliest order start or clock-in time of the export, null when it holds neither.
    /// </summary>
    public class EvralinDataCache
    {
        public EvralinDataCache(XmlNode root)
        {
            Employees = new EmployeeList(root.SelectNodes("employees/employee"));
            MenuItems = new MenuItemList(root.SelectNodes("menuitems/menuitem"));
            Discounts = new DiscountList(root.SelectNodes("discounts/discount"));
            BreakTypes = new BreakTypeList(root.SelectNodes("breaktypes/breaktype"));
            PaymentTypes = new PaymentTypeList(root.SelectNodes("paymenttypes/paymenttype"));

            foreach (XmlNode node in root.SelectNodes("orders/order | clockrecords/clockrecord"))
            {
                DateTime? time = DataHelper.TryGetValueFromNode<DateTime?>(node, node.Name == "order" ? "starttime" : "intime", null);
                if (time.HasValue && (FirstEventTime == null || time < FirstEventTime))
                    FirstEventTime = time;
            }
        }

        public DateTime? FirstEventTime { get; private set; }

        public EmployeeList Employees { get; private set; }

        public MenuItemList MenuItems { get; private set; }

        public DiscountList Discounts { get; private set; }

        public BreakTypeList BreakTypes { get; private set; }

        public PaymentTypeList PaymentTypes { get; private set; }
    }
}
