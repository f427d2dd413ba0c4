/*
 * A list of errors, each tying a line item to a description and a reset flag.
 */
using ZALDETIA.CommonLibrary.Quotation;
using System.Collections.Generic;

namespace ZALDETIA.IDataAccess
{
	public class OutputErrorList : List<OutputError>{}

	public class OutputError
	{
		public clsLineItemMaster lim;
		public string Description = "";
		public bool forcesReset = true;
	}
}
