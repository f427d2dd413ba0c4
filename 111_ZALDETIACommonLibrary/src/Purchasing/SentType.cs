/*
 * Sent filter: not sent, sent, or All for both.
 */
namespace ZALDETIA.CommonLibrary.Purchasing
{
	public enum SentType : int
	{
		NotSent,
		Sent,
		All
	}
}
