/*
 * A serializable list of Order objects built on ValidatableList, offering a copy of its items as
 * EntityBase values and a data reader over them.
 */
using System;
using System.Collections.Generic;
using Brinofen.Common.Collections;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;


namespace Brinofen.POS.Evralin.BusinessObjects
{
    [Serializable]
    public class OrderList : ValidatableList<Order>
    {
        public OrderList() : base() { }

        public OrderList(IEnumerable<Order> collection) : base(collection) { }

        public List<EntityBase> ToBusinessObjectList()
        {
            // Copies into a new list, so later changes to this OrderList do not affect it.
            return new List<EntityBase>(this.ToArray());
        }

        public MxBusinessObjectDataReader<Order> CreateReader()
        {
            // Passes this list together with Order's reader property list, which determines the
            // columns the reader exposes.
            return new MxBusinessObjectDataReader<Order>(this, Order.ReaderPropertyInformation());
        }
    }
}
