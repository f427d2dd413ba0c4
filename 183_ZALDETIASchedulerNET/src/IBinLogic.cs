// IBinLogic, implemented by BaseBinLogic and used by 135's MainSchedulesControl, which creates the binning module a
// schedule names and runs it on a batch's items.
using System.Collections;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// A binning module of the scheduler: puts the items of a batch into numbered bins on numbered carts.
	/// </summary>
	public interface IBinLogic
	{
		void Initialize(BaseDataAccess dataAccess, SchedulerConfiguration config);

		bool CreateBinsPMS(ArrayList viewItems);

		bool CreateBins(ArrayList viewItems);
	}
}
