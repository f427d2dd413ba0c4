using System.Collections.Generic;
using System.IO;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.UI;

namespace ZALDETIA.RemoteDataAccess
{
	/// <summary>
	/// Finds newer catalog packages that have already been downloaded into the local autoloader
	/// cache.
	/// </summary>
	public class CacheDataAccess
	{
		#region Private Consts

		// autoloader content cache specific locations
		private const string PKCACHE_LOCATION = "\\Centerpoint\\Configurators\\PP\\PP1";
		private const string AUTOLOADER_CACHE_FOLDER = "\\AutoloaderFiles";

		#endregion Private Consts

		#region Properties

		public string AutoloaderCacheDirectory { get; private set; }

		public bool AutoloaderCacheInitialized { get; private set; }

		#endregion Properties

		#region Public Methods

		/// <summary>
		/// Returns false and leaves the cache uninitialized when the path is empty or the folder is
		/// missing, so every later lookup returns nothing.
		/// </summary>
		public bool InitializeAutoloaderCache(string cacheDirectory)
		{
			if (string.IsNullOrEmpty(cacheDirectory))
				return false;

			// Accepts either the parent folder or the AutoloaderFiles folder itself, and never
			// appends the suffix twice.
			if (!cacheDirectory.EndsWith(AUTOLOADER_CACHE_FOLDER))
				cacheDirectory = cacheDirectory + AUTOLOADER_CACHE_FOLDER;

			if (!FileSystemHelper.FullDirectoryPathExists(cacheDirectory))
				return false;

			AutoloaderCacheDirectory = cacheDirectory;
			AutoloaderCacheInitialized = true;

			return true;
		}

		/// <summary>
		/// Searches the autoloader PK Cache folders to find PK versions > localPKVersion
		/// that also contain folders for the supplied CatalogVersions and returns
		/// a list of results
		/// </summary>
		/// <param name="localPKVersion"></param>
		/// <returns></returns>
		public List<CatalogVersion> GetCatalogVersions(int localPKVersion, List<CatalogVersion> localPKVersionList)
		{
			List<CatalogVersion> lstCatalogVersions = new List<CatalogVersion>();

			if (!AutoloaderCacheInitialized)
				return lstCatalogVersions;

			var pkCacheDir = new DirectoryInfo(AutoloaderCacheDirectory + PKCACHE_LOCATION);
			if (!pkCacheDir.Exists)
				return lstCatalogVersions;

			// the version of the autoloaders, stored as the contents of v2.verfile
			bool IsValid = false;
			// These flags are carried across brands and are reset only after a brand has matched,
			// so each brand starts from a clean state.
			int brandID = -1;
			bool isCatalogVerFound = false;

			// get list of PKs from the autoloader PK cache
			var pkVersions = pkCacheDir.GetDirectories("pk*", SearchOption.TopDirectoryOnly);
			// Folder names look like pk<number> with an optional .patch and/or .manual suffix, for
			// example "pk12.patch" gives 12. Folders that don't parse are skipped.
			for (int i = 0; i < pkVersions.Length; i++)
			{
				int tempPKVersion;
				// make sure we are dealing with a direcotry name that contains an integer version
				if (int.TryParse(pkVersions[i].Name.Remove(0, 2)
												   .Replace(".patch", "")
												   .Replace(".manual", ""), out tempPKVersion))
				{
					// if this is a newer PK than is installed
					if (tempPKVersion > localPKVersion)
					{
						// find the v2.ver file with the correct autoloader version
						var verFiles = pkVersions[i].GetFiles("*.ver", SearchOption.AllDirectories);
						for (int j = 0; j < verFiles.Length; j++)
						{
							string brandName = "";
							// A .ver file sitting directly in the PK folder gets an empty brand
							// name, so it matches only a local entry whose brand name is empty.
							if (verFiles[j].Directory.Name != pkVersions[i].Name)
							{
								brandName = verFiles[j].Directory.Name; // for autoloaders, the sub folder is the brand name
							}

							foreach (CatalogVersion catVer in localPKVersionList)
							{
								// The brand match ignores case, and the first matching local entry
								// supplies the BrandID.
								if (catVer.BrandName.ToLower() == brandName.ToLower())
								{
									brandID = catVer.BrandID;
									isCatalogVerFound = true;
									break;
								}
							}

							if (isCatalogVerFound)
							{
								if (verFiles[j].Exists)
								{
									string version = ReadTextFile(verFiles[j]);
									// A brand counts only if its file text starts with "v2" and
									// ends with this PK number, for example "v2 ... 12" for pk12.
									// A trailing newline causes the match to fail.
									if (!string.IsNullOrEmpty(version) && version.StartsWith("v2") && version.EndsWith(tempPKVersion.ToString()))
									{
										IsValid = true;
									}
								}
								if (IsValid)
								{
									CatalogVersion cVer = new CatalogVersion();
									cVer.PKVersion = tempPKVersion;
									cVer.BrandName = brandName;
									cVer.BrandID = brandID;
									// One PK folder can yield several results, one for each
									// matching brand.
									lstCatalogVersions.Add(cVer);
								}
								IsValid = false;
								isCatalogVerFound = false;
							}
						}
					}
				}
			}	// for (int i = 0; i < pkVersions.Length; i++)

			return lstCatalogVersions;
		}

		/// <summary>
		/// Checks to see if a particular PK &amp; Brand folder exists in the local cache
		/// </summary>
		/// <param name="oCatalogVersion"></param>
		/// <returns></returns>
		public bool PKBrandFolderExists(CatalogVersion oCatalogVersion)
		{
			bool retVal = false;

			var localPKVersionList = new List<CatalogVersion>();
			var sCachedPKPath = string.Empty;

			if (oCatalogVersion == null || !AutoloaderCacheInitialized)
				return retVal;

			var pkCacheDir = new DirectoryInfo(this.AutoloaderCacheDirectory + PKCACHE_LOCATION);
			if (!pkCacheDir.Exists)
				return retVal;

			// Builds the plain pk<number> path; the suffixed variants below are tried in a fixed
			// order and the first hit wins.
			var sPKPath = pkCacheDir + "\\pk" + oCatalogVersion.PKVersion.ToString();

			//first try suffix free
			retVal = DoesPKBrandFolderExist(sPKPath, oCatalogVersion.BrandName);
			if (retVal)
				return retVal;

			// then .manual
			retVal = DoesPKBrandFolderExist(sPKPath + ".manual", oCatalogVersion.BrandName);
			if (retVal)
				return retVal;

			// then .patch
			retVal = DoesPKBrandFolderExist(sPKPath + ".patch", oCatalogVersion.BrandName);
			if (retVal)
				return retVal;

			// then .patch.manual
			retVal = DoesPKBrandFolderExist(sPKPath + ".patch.manual", oCatalogVersion.BrandName);
			if (retVal)
				return retVal;

			return retVal;
		}

		#endregion Public Methods

		#region Private Methods

		private bool DoesPKBrandFolderExist(string sPKPath, string BrandName)
		{
			// The brand subfolder is only checked when the PK folder itself exists.
			bool retVal = new DirectoryInfo(sPKPath).Exists;
			if (retVal)
				retVal = new DirectoryInfo(Path.Combine(sPKPath, BrandName)).Exists;

			return retVal;
		}

		private string ReadTextFile(FileInfo TextFile)
		{
			string sFileContents = string.Empty;

			//Create an instance of StreamReader to read from a file
			using (StreamReader sr = TextFile.OpenText())
			{
			    //Read the first line of text
			    sFileContents = sr.ReadToEnd();
			}

			return sFileContents;
		}

		#endregion Private Methods
	}
}
