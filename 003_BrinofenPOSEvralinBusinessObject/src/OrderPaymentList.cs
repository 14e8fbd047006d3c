/*
 * Holds order payments built from XML nodes, and turns the paid or refunded ones into sales rows,
 * an EntityBase list or a data reader.
 */
namespace Brinofen.POS.Evralin.BusinessObjects
{
    using System;
    using System.Collections.Generic;
    using System.Xml;
    using Brinofen.Common.Collections;
    using RENVATEC.Utilities;
    using Brinofen.Common.Domain;

    [Serializable]
    public class OrderPaymentList : ValidatableList<OrderPayment>
    {

        /// <summary>
        /// Each XML node becomes one OrderPayment in node order, all sharing the same cache; an
        /// empty node list gives an empty list.
        /// </summary>
        public OrderPaymentList(XmlNodeList nodeList, EvralinDataCache cache)
        {
            foreach (XmlNode node in nodeList)
            {
                this.Add(new OrderPayment (node,cache));
            }
        }

        public SalesMainList ToSalesMain(double quantity)
        {
            var salesMainList = new SalesMainList ();
            
            foreach (var orderPayment in this)
            {
                // Payments in any other state add no rows, so the result can be empty; the same
                // quantity goes to every qualifying payment.
                if (orderPayment.PaymentStateType == OrderPayment.OrderPaymentStateType.Paid
                    || orderPayment.PaymentStateType == OrderPayment.OrderPaymentStateType.Refunded)
                    salesMainList.AddRange(orderPayment.ToSalesMain(quantity));
            }
            return salesMainList;

        }
        public OrderPaymentList()
        {
        }

        public OrderPaymentList(IEnumerable<OrderPayment> collection) : base (collection)
        {
            
        }
        public List<EntityBase> ToBusinessObjectList()
        {
            // Builds a new list holding the same payment objects, typed as EntityBase.
            return new List<EntityBase> (this.ToArray());
        }
        public MxBusinessObjectDataReader<OrderPayment> CreateReader()
        {
            // The reader reads from this list, described by OrderPayment's property information.
            return new MxBusinessObjectDataReader<OrderPayment>(this,OrderPayment.ReaderPropertyInformation());
        }
    }
}
