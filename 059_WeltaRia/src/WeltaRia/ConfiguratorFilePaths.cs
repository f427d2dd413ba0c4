/*
 * Works out the folder and file paths the configurator uses for PK DLLs, PK databases, images and
 * the local database, from the configurator folder, the private folder name and the PK version
 * settings. The constructor computes the base paths once. The getters and brand methods then
 * append either the single overall PK version or, when a per-brand version dictionary was given,
 * that brand's version, plus the brand's backend subfolder. In a terminal session with the
 * shared-folder setting on, database paths move to the terminal server database directory, while
 * DLL paths stay under the configurator folder unless the PK version is negative.
 */
using System;
using System.IO;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;

namespace WeltaRia
{
    public class ConfiguratorFilePaths
    {
        #region [  Properties  ]

        /// <summary>
        /// True exactly when the constructor received a non-null brand version dictionary; path
        /// builders then skip the overall version and append a per-brand one.
        /// </summary>
        public bool UseBrandPKVersions { get; private set; }
        /// <summary>
        /// Maps a brand ID to its PK version, and key 0 is read for the main PK folders. It is null
        /// when per-brand versions are off.
        /// </summary>
        public System.Collections.Generic.Dictionary<int, int> BrandPKVersions { get; private set; }
        public int OverallPKVersion { get; private set; }
        public string ConfiguratorPath { get; private set; }
        public string PrivatePath { get; private set; }
        public string AppPath { get; private set; }
        public string AppMDBPath { get; private set; }
        public string PKLocation { get; private set; }
        /// <summary>
        /// Folder holding the PK databases before any per-brand version number is appended; it can
        /// differ from PKLocation only under terminal services.
        /// </summary>
        private string PKMDBPath { get; set; }
        public string ConfiguratorImagesPath { get; private set; }
        public string AppImagesPath { get; private set; }
        public string OperatingPath { get; private set; }

        /// <summary>
        /// Filled on the first read of LocalCenterPointDatabase.
        /// </summary>
        private string _localCenterPointDatabase;
        public string LocalCenterPointDatabase
        {
            get
            {
                // Resolved only once, so a .sdf file created or removed later is not noticed. The
                // .sdf file wins when it exists; otherwise the .mdb path is returned without
                // checking that it exists.
                if (_localCenterPointDatabase == null)
                {
                    if (File.Exists(AppMDBPath + "\\centerpoint.sdf"))
                        _localCenterPointDatabase = AppMDBPath + "\\centerpoint.sdf";
                    else
                        _localCenterPointDatabase = AppMDBPath + "\\centerpoint.mdb";
                }

                return _localCenterPointDatabase;
            }
        }

        public string MainPKDatabaseFolder
        {
            get
            {
                string path = PKMDBPath;
                // With per-brand versions the entry under key 0 is appended, e.g. ...\PK plus 14
                // gives ...\PK14. The indexer throws KeyNotFoundException if key 0 is absent.
                if (this.UseBrandPKVersions == true)
                    path += this.BrandPKVersions[0].ToString();

                return path;
            }
        }

        public string MainPKDllFolder
        {
            get
            {
                // Same rule as MainPKDatabaseFolder, but it starts from the DLL folder instead of
                // the database folder.
                string path = PKLocation;
                if (this.UseBrandPKVersions == true)
                    path += this.BrandPKVersions[0].ToString();

                return path;
            }
        }
        #endregion

        #region  [  Constructors  ]

        public ConfiguratorFilePaths(ParadigmPlusAppConfig appConfig, int pkversionnum, string spkpath, string sprivatepath, System.Collections.Generic.Dictionary<int,int> brandPKVersions)
		{
            this.OverallPKVersion = pkversionnum;
            this.ConfiguratorPath = spkpath;
            this.PrivatePath = sprivatepath;
            this.UseBrandPKVersions = brandPKVersions != null;
            this.BrandPKVersions = brandPKVersions;

            // Terminal-server handling applies only when the config asks for a shared app folder
            // and the process is actually running in a terminal session.
            bool isTerminalServices = appConfig.UseSharedAppFolderForTerminalServices && ZALDETIA.CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession();

			// Removes every case-insensitive occurrence of the private folder name and lowercases
			// the result; e.g. C:\PPlus\Site1 with Site1 gives c:\pplus\ with the trailing slash
			// kept.
			AppPath = spkpath.ToLower().Replace(sprivatepath.ToLower(),"");
			AppMDBPath = AppPath;
            if (isTerminalServices)
                AppMDBPath = appConfig.TerminalServerDatabaseDirectory;

			// Without brand versions the overall version is appended here, e.g. version 12 gives
			// ...\PK12. With them, the number is added later for each brand.
			PKLocation = spkpath + "\\PK";
            if(this.UseBrandPKVersions == false)
                PKLocation += pkversionnum.ToString();

			PKMDBPath = PKLocation;
            if(isTerminalServices)
            {
                //FENMERO database files are copied to sub folders by the Report server based on the Paradigm Plus path, not the PK version.
                if (appConfig.SharedDatabasesForTerminalServices.HasFlag(SharedDatabasesForTerminalServices.PK) == false ||
                    appConfig.TerminalServicesSharedPKDatabaseMinimumPKVersion > pkversionnum ||
                    pkversionnum <= 0)
                {
                    // The path is redirected when PK databases are not in the shared set, when the
                    // version is below the configured minimum, or when the version is zero or
                    // negative; e.g. D:\TSData, private folder Site1 and version 12 give
                    // D:\TSData\Site1\PK12.
                    PKMDBPath =  appConfig.TerminalServerDatabaseDirectory + "\\" + sprivatepath + "\\PK";

                    if (this.UseBrandPKVersions == false)
                        PKMDBPath += pkversionnum.ToString();
                }

                // A negative version always takes the redirect above, so the DLL folder then
                // points at that same database folder.
                if(pkversionnum < 0)
                {
                    //If we're supposed to be using the local PK database, and not a database from the Central location, we may be on a workstation.
                    //	In this case, set both the dll and mdb paths to the path where the local paradigm plus database is stored.
                    PKLocation = PKMDBPath;
                }
            }

			// Images sit in the parent of the configurator folder; e.g. C:\PPlus\Site1 gives
			// C:\PPlus\Images. A path with no backslash makes Substring throw
			// ArgumentOutOfRangeException.
			ConfiguratorImagesPath = spkpath.Substring(0, spkpath.LastIndexOf(@"\")) + "\\Images";
            AppImagesPath = System.IO.Path.Combine(AppPath, "Images");
			// This is set after the terminal-server override, so it follows the database folder.
			OperatingPath = AppMDBPath;
        }
        #endregion

        /// <summary>
        /// BrandsHelper picks the database file in the main PK database folder, and its kind is
        /// then mapped to a data provider. Any kind other than SQLite or Access yields null.
        /// </summary>
        public void GetMainPKDatabaseFile(out DataProviderType? localDatabaseType, out string filePath)
        {
            BrandDatabaseType dbType;
            BrandsHelper.DeterminePPlusDBFile(this.MainPKDatabaseFolder, out dbType, out filePath);

            switch (dbType)
            {
                case BrandDatabaseType.SqlLite:
                    localDatabaseType = DataProviderType.SQLite;
                    break;
                case BrandDatabaseType.Access:
                    localDatabaseType = DataProviderType.OleDb;
                    break;
                default:
                    localDatabaseType = null;
                    break;
            }
        }

        public string GetBrandDatabaseFile(Brand brand)
        {
            BrandDatabaseType dbType;
            string dbFilePath;
            BrandsHelper.DeterminePPlusDBFile(this.GetBrandDatabaseFolder(brand), out dbType, out dbFilePath);

            return dbFilePath;
        }

        /// <summary>
        /// A brand's database folder is the PK database folder, then the brand's version when
        /// per-brand versions are on, then the brand's backend name as a subfolder if one is set.
        /// </summary>
        public string GetBrandDatabaseFolder(Brand brand)
        {
            string dbPath = PKMDBPath;
            if (this.UseBrandPKVersions == true)
                dbPath += this.BrandPKVersions[brand.BrandID].ToString();

            if (!String.IsNullOrEmpty(brand.BackendName))
                dbPath = Path.Combine(dbPath, brand.BackendName);
            
            return dbPath;
        }

        /// <summary>
        /// Mirrors GetBrandDatabaseFolder but starts from the DLL folder, so outside terminal
        /// services both return the same path.
        /// </summary>
        public string GetBrandDllFolder(Brand brand)
        {
            string dllPath = PKLocation;
            if (this.UseBrandPKVersions == true)
                dllPath += this.BrandPKVersions[brand.BrandID].ToString();

            if (!String.IsNullOrEmpty(brand.BackendName))
                dllPath = Path.Combine(dllPath, brand.BackendName);

            return dllPath;
        }

        /// <summary>
        /// The subfolder comes from the brand's PK vendor backend name, not its backend name, under
        /// the configurator images folder.
        /// </summary>
        public string GetBrandImagePath(Brand brand)
        {
            string imageFolder = ConfiguratorImagesPath;

            if (!String.IsNullOrEmpty(brand.PKVendorBackendName))
                imageFolder = Path.Combine(imageFolder, brand.PKVendorBackendName);

            return imageFolder;
        }

        public string GetBrandDllListFile(Brand brand)
        {
            // e.g. brand 3 gives <brand DLL folder>\PK_DLLList_3.dat.
            return Path.Combine(this.GetBrandDllFolder(brand), "PK_DLLList_" + brand.BrandID.ToString() + ".dat");
        }

        public int GetBrandPKVersion(Brand brand)
        {
            // Throws KeyNotFoundException when per-brand versions are on and the brand ID has no
            // entry.
            int pkVersion = this.OverallPKVersion;
            if (this.UseBrandPKVersions == true)
                pkVersion = this.BrandPKVersions[brand.BrandID];

            return pkVersion;
        }
    }
}
