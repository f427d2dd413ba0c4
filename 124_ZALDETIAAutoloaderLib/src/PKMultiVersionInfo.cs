using ZALDETIA.AutoloaderLib.Shared;
using System;
using System.Collections.Generic;
using System.Linq;


namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// Used for a cached pk version.
	/// </summary>
	public class CachePKVersion
	{
		public BrandVersion BrandVersionInfo
		{ get; set; }

		public PKCacheLocationType PKLocation
		{ get; set; }

		/// <summary>
		/// Default Constructor
		/// </summary>
		public CachePKVersion()
		{
			Init();
		}

		/// <summary>
		/// Starts with an empty BrandVersion and location None, so a new entry counts as not
		/// located until PKLocation is set.
		/// </summary>
		private void Init()
		{
			BrandVersionInfo = new BrandVersion();
			PKLocation = PKCacheLocationType.None;
		}
	}







	/// <summary>
	/// A list of Pk's version except this is a list of cached versions.
	/// </summary>
	public class CachePKVersionList : List<CachePKVersion>
	{
		//Interestingly enough if I make the private methods as shared its public counter
		//part will become effectively shared causing a tremendous managmeent issue later.
		//Either both private and public methods are shared or both are non-shared.

		/// <summary>
		/// Gets a clonedcache PK version list for a specific brand from the object collection.
		/// </summary>
		public CachePKVersionList GetCachePKVersionListForBrand(int BrandID)
		{
			CachePKVersionList retValue = new CachePKVersionList();  //Return a new list with only those items for a specific brand.

			foreach (CachePKVersion pkVersion in this)
			{
				if (pkVersion.BrandVersionInfo.BrandID == BrandID)
					retValue.Add(pkVersion);
			}

			return retValue;
		}







		/// <summary>
		/// Given a specific brandID and PK version, retrieve the collection item.
		/// </summary>
		public CachePKVersion GetCachePKVersion(int BrandID, int PKVersion)
		{
			CachePKVersion retValue = null;

			foreach (CachePKVersion CachePKVersion in this)
			{
				if ((CachePKVersion.BrandVersionInfo.BrandID == BrandID) &&
					(CachePKVersion.BrandVersionInfo.PKVersion == PKVersion))
				{
					retValue = CachePKVersion;
					break;
				}
			}

			return retValue;
		}








		/// <summary>
		/// This verifies that all the pk versions are located and thus we can replace without issue.
		/// </summary>
		public bool AreAllCacheVersionsLocated(ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
		{
			bool retValue = true;

			foreach (CachePKVersion cachePKVersion in this)
			{
				if (cachePKVersion.PKLocation == PKCacheLocationType.None)
				{
					retValue = false;

					AutoloaderServerSideUpdateRecord record = cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(AutoloaderLib.UpdateTypes.CacheValidation));
					record.PKVersion = cachePKVersion.BrandVersionInfo.PKVersion;
					record.PKBrands = cachePKVersion.BrandVersionInfo.BrandName;
					string msg = String.Format("The required PK version: {0}, Brand Name: {1} is not present or corrupted in the cache.", record.PKVersion, cachePKVersion.BrandVersionInfo.BrandName);
					cacheValidationErrors.RecordUpdateError(record, msg);
				}
			}

			return retValue;
		}




		/// <summary>
		/// Return an ordered list of the pk versions presnet in this list.
		/// </summary>
		public List<int> GetPKVersionList()
		{
			List<int> returnValue = new List<int>();

			foreach (CachePKVersion cachePKVersion in this)
			{
				if (returnValue.Contains(cachePKVersion.BrandVersionInfo.PKVersion) == false)
					returnValue.Add(cachePKVersion.BrandVersionInfo.PKVersion);
			}

			returnValue.Sort();

			return returnValue;
		}
	}






}
