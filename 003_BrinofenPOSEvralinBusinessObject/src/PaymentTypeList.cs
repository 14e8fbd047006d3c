/*
 * Collects PaymentType objects in a validatable list, which is built empty, from an existing
 * sequence, or from XML with one PaymentType per node in node order. It can copy itself into a
 * List of EntityBase or wrap itself in a data reader using PaymentType.ReaderPropertyInformation.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;

using Brinofen.Common.Collections;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Evralin.BusinessObjects {
	[System.Serializable]
	public class PaymentTypeList : ValidatableList<PaymentType> {
		public PaymentTypeList(System.Xml.XmlNodeList nodeList) {
			foreach(System.Xml.XmlNode node in nodeList) {
				this.Add(new PaymentType(node));
			}
		}
		public PaymentTypeList() {}
		public PaymentTypeList(IEnumerable<PaymentType> collection) : base(collection) {}
		public List<EntityBase> ToBusinessObjectList() {
			return new List<EntityBase>(this.ToArray());
		}
		public MxBusinessObjectDataReader<PaymentType> CreateReader() {
			return new MxBusinessObjectDataReader<PaymentType>(this, PaymentType.ReaderPropertyInformation());
		}
	}
}
