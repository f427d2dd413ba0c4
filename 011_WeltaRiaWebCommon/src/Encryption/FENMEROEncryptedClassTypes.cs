/*
 * Declares a three-value enum, numbered 0 to 2 in declaration order.
 */
namespace WeltaRia.WebCommon.Encryption
{
	public enum FENMEROEncryptedClassTypes
	{
		Unknown,
		Image,
		WebPage
	}
}
