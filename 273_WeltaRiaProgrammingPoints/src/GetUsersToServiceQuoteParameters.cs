/*
 * Pairs an input type holding a quote ID and a list of user IDs with a result type holding its own
 * list. Neither list is created here, so both start null.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	public class GetUsersToServiceQuoteParameters : BaseProgrammingPointParams
	{
		public Guid QuoteID { get; set; }
		public List<string> UserIdList { get; set; }
		public GetUsersToServiceQuoteParameters(clsApplicationObject appObject)
			: base(appObject)
		{
		}
	}

	public class GetUsersToServiceQuoteResultsParameters
	{
		public List<string> UserIdList { get; set; }
	}
}
