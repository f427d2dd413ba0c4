/*
 * Move direction: None is the zero default, then Up and Down.
 */
namespace ZALDETIA.CommonLibrary.Purchasing
{
	public enum DirectionToMove : int
	{
		None,
		Up,
		Down
	}
}
