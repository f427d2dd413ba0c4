/*
 * Concrete metal material that tags its serialized form with SID and hands the base class fresh
 * instances of itself.
 */
namespace WeltaRia
{
    public class MetalMaterial : AMetalMaterial
    {
	  public const string SID = "Groove";
	  public MetalMaterial()
		: base()
	  {
	  }

	  protected override AMetalMaterial GetNewInstance()
	  {
		return new MetalMaterial();
	  }

	  protected override string GetSerializationIdentifier()
	  {
		return SID;
	  }

	}
}
