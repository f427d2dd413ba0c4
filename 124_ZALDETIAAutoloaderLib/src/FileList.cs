using ZALDETIA.AutoloaderLib;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;


namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// This is the structure that tells how the file was zipped.
	/// </summary>
	public struct FileStruct
	{
		public string FileName;

		public string BasePath;

		public long FileSize;

		public int FileChunk;

		public long? FileChunkSize;

		public string Version;

		/// <summary>
		/// Indicates whether this was a Binary Diff or Full Zip
		/// </summary>
		public ZipTypes ZipType;

		/// <summary>
		/// This refers only to media files that are shipped with the modules and that
		/// do not have a version stamped on the file (like images and sounds).
		/// </summary>
		public bool UnversionedFile;

		public bool FileExistsOnLocalMachine;

		/// <summary>
		/// This refers to the content update file timestamp from the web server
		/// </summary>
		public DateTime? TimeStamp;


		/// <summary>
		/// Copies every field one by one, so any field added to the struct must also be added here
		/// or clones will lose it.
		/// </summary>
		public FileStruct Clone()
		{
			FileStruct fsClone = new FileStruct();
			fsClone.FileChunk = FileChunk;
			fsClone.FileName = FileName;
			fsClone.FileChunkSize = FileChunkSize;
			fsClone.BasePath = BasePath;
			fsClone.FileSize = FileSize;
			fsClone.Version = Version;
			fsClone.ZipType = ZipType;
			fsClone.UnversionedFile = UnversionedFile;
			fsClone.FileExistsOnLocalMachine = FileExistsOnLocalMachine;
			fsClone.TimeStamp = TimeStamp;
			return fsClone;
		}

	}







	public struct ZipFileStruct
	{
		public string FileName;

		public string BasePath;

		public long FileSize;

		public int FileChunk;

		public int Version;

		public int BrandID;

		public bool AddVersionToBasePath;

		/// <summary>
		/// All files should be downloaded as csv and treated inside Centerpoint. 
		/// This indicates whether the file should open, after being downloaded.
		/// </summary>
		public bool Open { get; set; }

		/// <summary>
		/// This field is true if this file was sent from the pk server to be used for installs
		/// with pensions.
		/// </summary>
		public bool SkipRuleUpdate;

		public bool FullRelease;

		/// <summary>
		/// An indicator that this product version is currently installed on the user's machine,
		/// being re-reinstalled as an upgrade or installed fresh because it was deleted from the
		/// hard drive.
		/// </summary>
		public bool CurrentUserHasAccessToBrand;
	}







	/// <summary>
	/// This is the struct that holds information about each file
	/// </summary>
	public struct DBStruct
	{
		public string DBName;

		public string DBPath;

		/// <summary>
		/// This is the full patch of version 0813101, DBVersion is the string representation of the
		/// version number so if version for AppData is 13 then DBVersion will be "000000013"
		/// </summary>
		public string DBVersion;

		/// <summary>
		/// This is the total size of this file after being unzipped
		/// </summary>
		public int TotalSize;

		public bool DownloadNewDB;

		public ArrayList alTables;

		public string SupportManifestName;

		public bool ForCachePopulation;

		public string Password;

		public string PasswordAccessKey;

		/// <summary>
		/// Keyed by table name.
		/// </summary>
		public Dictionary<string, TableLevelData> AllTableLevelData; //<TableName, TableLevelData>


		/// <summary>
		/// Worked out from DBPath on every read rather than stored, so changing DBPath changes the
		/// provider type.
		/// </summary>
		public DataProviderType DatabaseType
		{
			get
			{
				return DBFactory.GetDataProviderType(DBPath);
			}
		}
	}







	public class TableLevelData
	{
		//Note:  Unless explicitly set to true, inheritence is never assumed.
		public bool IncludeParentClients;

		public bool IncludeVendorClients;
	}







	/// <summary>
	/// This is struct that holds information about each file
	/// </summary>
	public struct DBTable
	{
		/// <summary>
		/// This is the name of the table that we will include in this DB
		/// </summary>
		public string TableName;

		/// <summary>
		/// The new version for this table
		/// </summary>
		public int NewVersion;

		/// <summary>
		/// The current version for this table
		/// </summary>
		public string CurrentVersion;

		/// <summary>
		/// XMl files with data rows that needs to be inserted into this table
		/// </summary>
		public ArrayList alXMLFiles;

		public Guid GUID;

		public string SubTableData;

		/// <summary>
		/// Only the exact, case-sensitive values "UserClients" and "UserOrVendorClient" give
		/// Client, and "ClientGroupings" gives ClientGrouping; null, empty or any other text gives
		/// None.
		/// </summary>
		public SQLToAccessFilterType FilterType
		{
			get
			{
				SQLToAccessFilterType retValue = SQLToAccessFilterType.None;

				if (!String.IsNullOrEmpty(SubTableData))
				{
					if ( (SubTableData == "UserClients") || 
						 (SubTableData == "UserOrVendorClient") )
					{
						retValue = SQLToAccessFilterType.Client;
					}
					else if (SubTableData == "ClientGroupings")
					{
						retValue = SQLToAccessFilterType.ClientGrouping;
					}
				}

				return retValue;
			}
		}
	}







	/// <summary>
	/// This is the list of all files that we need to download/update.
	/// </summary>
	public class FileStructList : List<FileStruct>
	{
		/// <summary>
		/// Basically the name of the DB
		/// </summary>
		public string AppPath;

		/// <summary>
		/// This will tell us what the destination of the unzipped files will be.  As an example, the autoloader will set
		/// this to the current working directory while the reinstall process will overwrite this because they need the
		/// zip files to live in a different directory but the unzipped files to live inside the working current.
		/// </summary>
		public string UnzipDestination;

		/// <summary>
		/// Name of list
		/// </summary>
		public string ListName;

		public DownloadType DownloadType;

		public string ManifestFileName;

		public int Version;


		public FileStructList()
		{
			Initialize();
		}
		public FileStructList(int capacity)
			: base(capacity)
		{
			Initialize();
		}
		public FileStructList(IEnumerable<FileStruct> collection)
			: base(collection)
		{
			Initialize();
		}

		/// <summary>
		/// Shared by all three constructors so every list starts with empty names, no download
		/// type, no manifest and the default app path.
		/// </summary>
		private void Initialize()
		{
			ListName = String.Empty;
			UnzipDestination = String.Empty;
			DownloadType = DownloadType.None;
			ManifestFileName = null;
			AppPath = "\\Centerpoint";
		}


		//FileStructList clone().
		public FileStructList Clone()
		{
			FileStructList clonedList = new FileStructList();
			clonedList.AppPath = AppPath;
			clonedList.DownloadType = DownloadType;
			clonedList.ListName = ListName;
			clonedList.ManifestFileName = ManifestFileName;
			clonedList.UnzipDestination = UnzipDestination;
			clonedList.Version = Version;

			//Now clone all of the files in the list.
			foreach (FileStruct fs in this)
			{
				FileStruct fileClone = fs.Clone();
				clonedList.Add(fileClone);
			}

			return clonedList;
		}


	} //Class.
}
