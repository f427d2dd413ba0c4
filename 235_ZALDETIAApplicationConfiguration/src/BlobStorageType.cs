/*
 * Names where blob data is kept: zero means unspecified, then Azure is one and Disc is two.
 */
namespace ZALDETIA.ApplicationConfiguration
{
    public enum BlobStorageType
	{
		NotSpecified = 0,

		Azure,
		Disc
	}
}
