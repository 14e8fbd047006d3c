/*
 * Holds BreakType entries in a validatable list that can start empty, be copied from another
 * sequence or be filled from XML nodes, and exposes its items as a plain entity list or as a data
 * reader.
 */
using Brinofen.Common.Collections;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;
using System;
using System.Collections.Generic;
using System.Xml;

namespace Brinofen.POS.Evralin.BusinessObjects
{
    [Serializable]
    public class BreakTypeList : ValidatableList<BreakType>
    {
        /// <summary>
        /// Builds one BreakType per node, in node order.
        /// </summary>
        public BreakTypeList(XmlNodeList nodeList)
        {
            foreach (XmlNode node in nodeList)
            {
                Add(new BreakType(node));
            }
        }

        public BreakTypeList()
        {
        }

        public BreakTypeList(IEnumerable<BreakType> collection)
            : base(collection)
        {
        }

        public List<EntityBase> ToBusinessObjectList()
        {
            return new List<EntityBase>(ToArray());
        }

        public MxBusinessObjectDataReader<BreakType> CreateReader()
        {
            return new MxBusinessObjectDataReader<BreakType>(this, BreakType.ReaderPropertyInformation());
        }
    }
}
