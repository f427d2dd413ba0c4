/*
 * Declares a handler taking assembly sequence IDs and a master schedule ID.
 */
using System.Collections.Generic;

namespace ZALDETIA.TrackingShared
{
	public delegate void PrintPaperworkForAssemblies(List<int> alAssemblySequenceIDs, int masterScheduleID);
}
