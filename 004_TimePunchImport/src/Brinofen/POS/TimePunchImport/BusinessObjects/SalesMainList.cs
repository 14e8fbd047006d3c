/*
 * Typed list that ProcessFile fills with one file's SalesMain rows and hands to
 * SalesMainService.Insert.
 */
using System.Collections.Generic;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Brinofen.POS.TimePunchImport.BusinessObjects
{
	public class SalesMainList : List<SalesMain>
	{
		
	}
}
