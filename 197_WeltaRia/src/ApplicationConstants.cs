/*
 * Holds one application-wide, read-only string constant.
 */
namespace WeltaRia
{
	public static class ApplicationConstants
	{
		public static readonly string m_cMainPK = @"\MainPK";
	}
}
