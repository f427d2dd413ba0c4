/*
 * Describes a triggered suggestion by name, test codes and extra string fields, and passes it with
 * the quote to a handler. It also passes any new line item master that was created. Only the extra
 * field dictionary is created up front; the suggestion info and the new master start null.
 */
using System.Collections.Generic;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;

namespace WeltaRia.ProgrammingPoints
{
	public class SuggestionInformation
	{
		public SuggestionInformation()
		{
			ExtraFields = new Dictionary<string, string>();
		}
		public string Name { get; set; }
		public string ABTestCode { get; set; }
		public string ABTestActionCode { get; set; }
		public Dictionary<string, string> ExtraFields { get; set; }
	}

	public class SuggestionTriggeredActionParameters : BaseQuoteProgrammingPointParams
	{
		public SuggestionInformation SuggestionInformation { get; set; }
		public clsLineItemMaster NewLineItemMasterCreated { get; set; }

		public SuggestionTriggeredActionParameters(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote)
		{
		}
	}
}
