/*
 * Who assembles or finishes a quoted product: the manufacturer or the client.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum AssemblyTypes
	{
        ManufacturerAssembled,
        ClientAssembled,
        ClientFinished
	}
}
