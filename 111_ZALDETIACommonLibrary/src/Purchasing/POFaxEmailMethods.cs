/*
 * Byte-backed ways to send a purchase order; Fax is the zero default and None is 3.
 */
namespace ZALDETIA.CommonLibrary.Purchasing
{
	public enum POFaxEmailMethods : byte
	{
		Fax,
		Email,
		Print,
		None,
		EDI,
		EDIAndFax,
		EDIAndEmail
	}
}
