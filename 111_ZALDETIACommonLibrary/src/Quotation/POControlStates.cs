/*
 * Whether a PO control is collapsed (0) or expanded (1).
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum POControlStates : int
	{
		NotExpanded,
		Expanded
	}
}
