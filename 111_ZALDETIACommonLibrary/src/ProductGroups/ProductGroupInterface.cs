/*
 * Lets an implementer expose an active product group that can be read and set.
 */
namespace ZALDETIA.CommonLibrary.ProductGroups
{
	public interface ProductGroupInterface
	{
		clsProductGroup ActiveProductGroup { get; set; }
	}
}
