/*
 * Defines two data holders for resource scheduling searches. The first carries configuration, a
 * data access object, a result table, custom filters and a search filter; the second carries only
 * a result table and custom filters. Each constructor creates an empty custom filter dictionary,
 * so handlers can add entries without a null check, while all other members start null.
 */
using System.Collections.Generic;
using System.Data;
using IDA = ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationConfiguration;

using RS = ResourceSchedulingClassLibrary;

namespace WeltaRia.ProgrammingPoints
{
	public class RunResourceSchedulingSearchParameters
	{
		public ResourceSchedulingConfiguration ResourceSchedulingConfig { get; set; }
		public IDA.IResourceSchedulingDataAccess ResourceSchedulingDataAccess { get; set; }
		public DataTable SearchResults { get; set; }
		public Dictionary<string, string> CustomFilters { get; set; }
		public RS.AppointmentSearchFilter Filters { get; set; }
		public RunResourceSchedulingSearchParameters()
		{
			this.CustomFilters = new Dictionary<string, string>();
		}
	}

	public class ModifyResourceSchedulingSearchResultsParameters
	{
		public DataTable SearchResults { get; set; }
		public Dictionary<string, string> CustomFilters { get; set; }
		public ModifyResourceSchedulingSearchResultsParameters()
		{
			this.CustomFilters = new Dictionary<string, string>();
		}
	}
}
