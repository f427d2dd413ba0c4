// The modeling lists, used by ModelDataAccess and ModelCalenderControl, beside 062's modeling data classes they hold.
using System.Collections;
using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET.Modeling
{
	/// <summary>The assembly sequences of a work center on a schedule and shift.</summary>
	public class AssemblySeqDataList : List<AssemblySeqData>
	{
	}

	/// <summary>The shift instances of a day, in start-hour order.</summary>
	public class ShiftInstanceDataList : List<ShiftInstanceData>
	{
	}

	/// <summary>The master schedules (MasterScheduleData) the calendar shows; the list view's item tags go in as they are.</summary>
	public class MasterScheduleDataList : ArrayList
	{
	}
}
