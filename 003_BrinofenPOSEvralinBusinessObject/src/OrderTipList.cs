/*
 * Holds the tip amounts of one order and turns each non-zero tip into its own "Tips" sales row.
 */
using System;
using System.Xml;
using Brinofen.Common.Collections;
using Brinofen.Common.Data;

namespace Brinofen.POS.Evralin.BusinessObjects
{
    /// <summary>
    /// The tips of an order (ordertips/ordertip): one "Tips" row per tip with an amount.
    /// </summary>
    [Serializable]
    public class OrderTipList : ValidatableList<decimal>
    {
        public OrderTipList(XmlNodeList nodeList)
        {
            foreach (XmlNode node in nodeList)
            {
                // A tip without a readable amount is stored as 0 and so produces no row later.
                this.Add(DataHelper.TryGetValueFromNode<decimal>(node, "amount", 0));
            }
        }

        public SalesMainList ToSalesMain(double quantity)
        {
            SalesMainList records = new SalesMainList();
            foreach (decimal amount in this)
            {
                // Negative amounts still give rows, and each row gets the same quantity. For
                // example, tips 2.00, 0 and 3.50 give two rows.
                if (amount != 0)
                    records.Add(new SalesMain(null, "F", null, "Tips", null, 0, null, quantity, amount, null, null, null, 0, 0, string.Empty, 0, 0, 0, 0, string.Empty, null, "Tips", null, null, null, null));
            }
            return records;
        }
    }
}
