/*
 * Outstanding filter: not outstanding, outstanding, or All for both.
 */
namespace ZALDETIA.CommonLibrary.Purchasing
{
	public enum OutstandingType : int
	{
		NotOutstanding,
		Outstanding,
		All
	}
}
