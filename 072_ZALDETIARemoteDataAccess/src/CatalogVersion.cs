namespace ZALDETIA.RemoteDataAccess
{
	/// <summary>
	/// A catalog package version of one brand, as CacheDataAccess finds it in the autoloader cache.
	/// </summary>
	public class CatalogVersion
	{
		public int PKVersion { get; set; }
		public string BrandName { get; set; }
		public int BrandID { get; set; }
	}
}
