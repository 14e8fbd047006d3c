/*
 * Declares one Insert that takes a list of Sales and an insertMxTransaction flag and returns a
 * bool.
 */
using Brinofen.BusinessObjects.LiveLink;
using System.Collections.Generic;

namespace Brinofen.POS.Obrerix.Services.Interface
{
	public interface ISalesMainService
	{
		bool Insert(List<Sales> sales, bool insertMxTransaction);
	}
}
