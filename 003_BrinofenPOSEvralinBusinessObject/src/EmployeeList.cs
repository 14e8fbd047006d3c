/*
 * Builds and holds a typed list of Employee objects: one per XML node, an empty list, or a copy of
 * an existing sequence. It can hand them out as a general entity list or wrap them in a data
 * reader that uses Employee's reader property set.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using Brinofen.Common.Collections;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Evralin.BusinessObjects
{
	[Serializable()] 
	public class EmployeeList : ValidatableList<Employee>
	{
		/// <summary>
		/// Adds one Employee per node, keeping the nodes' order; an empty node list gives an empty
		/// list.
		/// </summary>
		public EmployeeList(XmlNodeList nodeList)
		{
			foreach (XmlNode node in nodeList)
			{
				this.Add(new Employee(node));
			}
		}
		
		public EmployeeList() : base() {}

		public EmployeeList(IEnumerable<Employee> collection) : base(collection) {}

		/// <summary>
		/// The new list is a separate container but holds the same Employee objects, so edits to an
		/// item show in both lists.
		/// </summary>
		public List<EntityBase> ToBusinessObjectList()
		{
			return new List<EntityBase>(this.ToArray());
		}

		/// <summary>
		/// The reader is given this list itself together with Employee's reader property set.
		/// </summary>
		public MxBusinessObjectDataReader<Employee> CreateReader()
		{
			return new MxBusinessObjectDataReader<Employee>(this, Employee.ReaderPropertyInformation());
		}


	}
}
