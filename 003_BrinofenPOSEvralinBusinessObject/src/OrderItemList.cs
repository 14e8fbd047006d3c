/*
 * Holds order items and works over them as a group. Items are loaded from XML nodes, and their
 * taxes are summed. Only items in the Paid or Refunded state are turned into sales rows. The list
 * can also be exposed as generic entities or as a data reader.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using Brinofen.Common.Collections;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;


namespace Brinofen.POS.Evralin.BusinessObjects
{
    [Serializable]
    public class OrderItemList : ValidatableList<OrderItem>
    {
        /// <summary>
        /// Each XML node becomes one OrderItem, added in node order, and all of them share the same
        /// cache.
        /// </summary>
        public OrderItemList(XmlNodeList nodeList, EvralinDataCache cache)
        {
            foreach (XmlNode node in nodeList)
            {
                this.Add(new OrderItem(node, cache));
            }
        }

        /// <summary>
        /// An empty list yields 0.
        /// </summary>
        public decimal CombinedTax()
        {
            decimal tax;
            tax = 0M;
            foreach (OrderItem oi in this)
            {
                tax += oi.CombinedTax();
            }
            return tax;
        }

        public decimal CombinedRefundTax()
        {
            decimal tax;
            tax = 0M;
            foreach (OrderItem oi in this)
            {
                tax += oi.CombinedRefundTax();
            }
            return tax;
        }

        public SalesMainList ToSalesMain(long? parentID)
        {
            SalesMainList sales = new SalesMainList();
            foreach (OrderItem item in this)
            {
                // Items in any other state are skipped, so they never reach sales output.
                if (item.ItemStateType == OrderItem.OrderItemStateType.Paid ||
                     item.ItemStateType == OrderItem.OrderItemStateType.Refunded)
                {
                    // One item may contribute several sales rows.
                    sales.AddRange(item.ToSalesMain(parentID));
                }
            }
            return sales;
        }

        public OrderItemList()
            : base()
        {
        }

        public OrderItemList(IEnumerable<OrderItem> collection)
            : base(collection)
        {
        }

        public List<EntityBase> ToBusinessObjectList()
        {
            return new List<EntityBase>(this.ToArray());
        }

        public MxBusinessObjectDataReader<OrderItem> CreateReader()
        {
            // Reader columns come from OrderItem's property information.
            return new MxBusinessObjectDataReader<OrderItem>(this, OrderItem.ReaderPropertyInformation());
        }

    }


}
