using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Xml;

using Brinofen.Common;
using Brinofen.Common.Domain;
using Brinofen.Common.Collections;
using Brinofen.POS.Evralin.BusinessObjects;

namespace Brinofen.POS.Evralin.BusinessObjects
{
    /// <summary>
    /// Define a class for the OrderDiscountList to hold a list of OrderDiscounts
    /// </summary>
    [Serializable]
    public class OrderDiscountList : ValidatableList<OrderDiscount>
    {
        /// <summary>
        /// Create a OrderDiscount list from an XmlNodeList.
        /// </summary>
        /// <param name="nodeList">A list of XmlNodes.</param>
        /// <param name="cache">EvralinDataCache</param>
        public OrderDiscountList(System.Xml.XmlNodeList nodeList, EvralinDataCache cache)
        {
            // One OrderDiscount per node, in node order. Every one of them receives the same
            // cache.
            foreach (XmlNode node in nodeList)
            {
                this.Add(new OrderDiscount(node, cache));
            }
        }

        /// <summary>
        /// Convert the OrderDiscount lines into SalesMain records. 
        /// </summary>
        /// <returns>A list of SalesMain records.</returns>
        public SalesMainList ToSalesMain(double quantity)
        {
            SalesMainList records = new SalesMainList();

            foreach (OrderDiscount item in this)
            {
                if (item.DiscountStateType == OrderDiscount.OrderDiscountStateType.Paid ||
                    item.DiscountStateType == OrderDiscount.OrderDiscountStateType.Refunded)
                {
                    // The same quantity is passed to every discount's conversion.
                    records.Add(item.ToSalesMain(quantity));
                }
            }

            return records;
        }

        /// <summary>
        /// Default constructor.
        /// </summary>
        public OrderDiscountList()
            : base()
        {
        }

        /// <summary>
        /// Create a OrderDiscount list from a collection.
        /// </summary>
        /// <param name="collection">an IEnumerable collection</param>
        public OrderDiscountList(IEnumerable<OrderDiscount> collection)
            : base(collection)
        {
        }

        /// <summary>
        /// Convert this list to a list of EntityBase business objects.
        /// </summary>
        /// <returns>A list of EntityBase business objects.</returns>
        public List<EntityBase> ToBusinessObjectList()
        {
            // Takes a snapshot copy. Adding to the result later does not change this list.
            return new List<EntityBase>(this.ToArray());
        }

        /// <summary>
        ///  Creates a data reader over this list of OrderDiscount classes
        /// </summary>
        /// <returns>MxBusinessObjectDataReader</returns>
        public RENVATEC.Utilities.MxBusinessObjectDataReader<OrderDiscount> CreateReader()
        {
            // Exposes the list as rows, with columns in the order of
            // OrderDiscount.ReaderPropertyInformation.
            return new RENVATEC.Utilities.MxBusinessObjectDataReader<OrderDiscount>(this, OrderDiscount.ReaderPropertyInformation());
        }
    }
}
