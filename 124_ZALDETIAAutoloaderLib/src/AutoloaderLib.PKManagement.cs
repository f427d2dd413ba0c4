using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.IO;
using System.Linq;
using System.Management;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Security.Principal;
using Microsoft.Win32;
using ZALDETIA.AutoloaderLib.Shared;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        #region Private Methods
        /// <summary>
        /// This function performs the database query that must be used with
        /// the PKBrandDependencies function.
        /// The method must return the fields PKVersion and BrandID in that order.
        /// If the query is valid, brandVerionList will be non null and valid
        /// If the query is not valid, it will log an error and return null
        /// WARNING: This function will not filter out duplicate brand versions.;
        /// the calling function must do this since it has multiple criteria for removing them.
        /// </summary>
        /// <param name="oleConnection"></param>
        /// <param name="command"></param>
        /// <param name="brandVersionList"></param>
        /// <returns></returns>
        private bool RunPKBrandDependenciesQuery(DbConnection oleConnection,
            string command,
            out PKBrandDependenciesList brandVersionList)
        {
            // setup output
            brandVersionList = new PKBrandDependenciesList();
            bool success = true;

            // check database state
            if (oleConnection.State != ConnectionState.Open)
            {
                // A connection the caller passes in closed is opened and left open. The caller
                // still owns and closes it.
                oleConnection.Open();
            }
            using (DbCommand dbCommand = DBFactory.GetCommand(this.m_eDataProviderType, command, oleConnection))
            {
                using (DbDataReader reader = dbCommand.ExecuteReader())
                {
                    // Read from record
                    while (reader.Read())
                    {
                        object obj_PKVersion = reader["PKVersion"];
                        object obj_BrandID = reader["BrandID"];

                        // check nulls
                        if (obj_PKVersion != null && obj_BrandID != null)
                        {
                            // Check if the PKVersion already exists
                            foreach (PKBrandDependencies item in brandVersionList)
                            {
                                if (item.PKVersion == (int)obj_PKVersion)
                                {
                                    break;
                                }
                            }
                            // Add the brand version to the list of brand versions.
                            // If the brand already exists, the function handles duplicate/null values
                            brandVersionList.AddBrand((int)obj_PKVersion, (int)obj_BrandID);
                        }
                        else
                        {
                            // the querey must return PKVersion and BrandID in that order.
                            PostMessageToLogFile("Invalid query used for the function.",
                                "RunPKBrandDependenciesQuery", false);
                            // On a null column, any rows already gathered are discarded, so the
                            // caller never sees a partial list.
                            brandVersionList = new PKBrandDependenciesList();
                            success = false;
                            break;
                        }
                    }
                }
            }

            return success;

        }

        /// <summary>
        /// Helper function to remove versions from the list of PKversions
        /// Also, removes used version items from the "remove list", so that only non-found versions
        /// remain in that object.  The list will not contain duplicate entries.
        /// Returns the items removed as a comma delimited list.
        /// WARNING: the removal of brands does not work currerntly for the local system
        /// because the main version brands list is not removed.  Use this function if required.
        /// </summary>
        /// <param name="sourceList"></param>
        /// <param name="removeList"></param>
        /// <returns></returns>
        private StringBuilder RemoveVersionsFromList(PKBrandDependenciesList sourceList,
            PKBrandDependenciesList removeList, bool brandSpecific)
        {
            StringBuilder returnVal = new StringBuilder();
            // no distinction on PK and brand versions
            foreach (PKBrandDependencies removeItem in removeList)
            {

                if (brandSpecific == false)
                {
                    // no distinction on PK and brand versions
                    if (sourceList.Remove(removeItem.PKVersion))
                    {
                        // Versions are appended as "12,13,", keeping the trailing comma in this
                        // mode.
                        returnVal.Append(removeItem.PKVersion.ToString() + ",");
                    }
                }
                else
                {
                    // brand specific 
                    PKBrandDependencies sourceItem = null;

                    // find the source item
                    foreach (PKBrandDependencies tempItem in sourceList)
                    {
                        if (tempItem.PKVersion == removeItem.PKVersion)
                        {
                            sourceItem = tempItem;
                            // found it.
                            StringBuilder tempString = new StringBuilder();

                            // remove the PKversions in the object from the source 
                            foreach (int brand in removeItem.Brands)
                            {
                                // Brands are removed from the source entry in place, so the
                                // caller's list is changed.
                                sourceItem.Brands.Remove(brand);
                                tempString.Append(Environment.NewLine + "PKVersion: " + tempItem.PKVersion.ToString() + " - Brands: " + brand.ToString() + ",");
                            }

                            // The check keeps an empty builder from being trimmed. Otherwise the
                            // single trailing comma is dropped.
                            if (tempString.Length > 1)
                            {
                                tempString.Remove(tempString.Length - 1, 1);  // get rid of trailing comma
                            }

                            returnVal.Append(tempString);
                            break;
                        }
                    }

                    // remove the source item if it has no more brands
                    if (sourceItem != null && sourceItem.Brands.Count == 0)
                    {
                        sourceList.Remove(removeItem.PKVersion);
                    }
                }
            }

            return returnVal;
        }


        #region PK Management
        /// <summary>
        /// Removes the PK folder and any other PK related folder
        /// based on the id provided.
        /// </summary>
        /// <param name="pkVersion">The PK Version to be removed.</param>
        /// <returns>True on success, false otherwise.</returns>
        private bool DeletePK(Guid configuratorID, int pkVersion, string workingPath)
        {
            bool deleteResult = true;
            // The database entry is removed before the folder, so it is gone even when the folder
            // delete fails and this returns false.
            this.DeleteVersionEntry(configuratorID, pkVersion);
            if (workingPath != null && workingPath.Length > 0)
            {
                try
                {
                    if (Directory.Exists(this.RootDirectory + "\\" + workingPath + "\\PK" + pkVersion.ToString()))
                    {
                        Directory.Delete(this.RootDirectory + "\\" + workingPath + "\\PK" + pkVersion.ToString(), true);
                    }
                }
                catch
                {
                    deleteResult = false;
                }


            }
            PostMessageToLogFile("Cleaning up symbolic links", "Autoloader.PerformPKManagement", false);
            // Link cleanup runs even when the folder delete failed. DeletePKSymbolicLinks checks
            // on its own whether the version folder still exists.
            DeletePKSymbolicLinks(pkVersion, workingPath);
            return deleteResult;
        }

        /// <summary>
        /// Removed the specified brand that exists within the PK version provided.
        /// If the pkVersion provided is the only version in the Configurator's 
        /// directory, then the entire directory is removed.
        /// </summary>
        /// <param name="pkVersion">The PK Version where the brand exists.</param>
        /// <param name="brandName">The brand to be removed.</param>
        /// <returns>True on success, false on an error.</returns>
        public bool DeletePK(Guid configuratorID, int pkVersion, string brandName, string workingPath)
        {
            bool result = true;
            // Verify arguments provided are valid
            if (string.IsNullOrEmpty(workingPath))
                throw new ArgumentNullException("Working Path for brand " + brandName + " with PK Version " + pkVersion.ToString() + " and ConfiguratorID: " + configuratorID.ToString() + " cannot be null or empty.");

            try
            {
                PostMessageToLogFile(string.Format("Attempting to delete brand: {0} of PK Version: {1}", string.IsNullOrEmpty(brandName) ? "Main PK" : brandName, pkVersion), "Autoloader.PerformPKManagement", false);

                // Set main PK folder for PK version
                var mainPKFolder = this.RootDirectory + "\\" + workingPath + "\\PK" + pkVersion.ToString();
                var pkFolderToDelete = mainPKFolder;
                var versions = new List<string>();

                // If the Brand name is provided, modify the path to point to
                // the brand directory
                if (string.IsNullOrEmpty(brandName))
                {
                    // Gets a list of all brands in this version.
                    // Skips the main PK to return an empty list if there were not any brands.
                    versions = this.GetBrandNamesInPKVersion(configuratorID, pkVersion, true);
                }

                // Append the Brand value if it was provided.
                else
                {
                    pkFolderToDelete = pkFolderToDelete + "\\" + brandName;
                }

                // The PK Version was deleted and should not
                // attempt the deletion of a brand.
                bool pkDeleted = false;
                // The Brand was deleted 
                bool brandDeleted = false;

                // Verify the brand directory exists.
                if (Directory.Exists(pkFolderToDelete))
                {
                    var directory = new DirectoryInfo(pkFolderToDelete);
                    // If a brand was not provided, the entire directory
                    // pkVersion directory needs to be removed.
                    if (string.IsNullOrEmpty(brandName))
                    {
                        // Verify that this version is the only item in the directory
                        if (versions.Count == 0)
                        {
                            PostMessageToLogFile(string.Format("Successfully deleted version {0}, this includes Main PK and any other brands that may have been released.", pkVersion), "Autoloader.DeletePK", false);
                            Directory.Delete(pkFolderToDelete, true);
                            pkDeleted = true;
                        }
                        else
                        {
                            var orphanedDirectory = true;

                            // This directory has other brand folders within it. Verify
                            // that no other brands still exist for the provided
                            // pkVersion.
                            var subDirectories = directory.GetDirectories();

                            foreach (var directoryInsidePKFolder in subDirectories)
                            {
                                // This is a substring test, so folder "15" counts as a live brand
                                // when a brand named "15477" exists. Any match keeps the main
                                // folder.
                                if (versions.Any(dir => dir.Contains(directoryInsidePKFolder.Name)))
                                {
                                    orphanedDirectory = false;
                                    break;
                                }
                            }

                            // There are not other brands and/or directories
                            // in the directory. Remove this directory.
                            if (orphanedDirectory)
                            {
                                Directory.Delete(pkFolderToDelete, true);
                                pkDeleted = true;

                                PostMessageToLogFile("Successfully deleted Main PK for version: " + pkVersion, "Autoloader.DeletePK", false);
                            }
                            else
                            {
                                PostMessageToLogFile("Could not remove Main PK for version: " + pkVersion + " because one or more brand folder(s) still exists in " + mainPKFolder + ".", "Autoloader.DeletePK", false);
                            }
                        }
                    }

                    // Delete the brand provided
                    else
                    {
                        Directory.Delete(pkFolderToDelete, true);
                        brandDeleted = true;
                        PostMessageToLogFile(string.Format("Successfully deleted brand: {0} for version: {1}", brandName, pkVersion), "Autoloader.DeletePK", false);
                    }
                }
                else
                {
                    PostMessageToLogFile(string.Format("Brand: {0} does not exist inside PK{1} folder.", brandName, pkVersion), "Autoloader.DeletePK", false);
                    // A missing brand folder counts as deleted, so its stale database row is still
                    // removed below.
                    brandDeleted = true;
                }

                // Check for a main folder being delete without the brand version
                // being removed as well.
                if (!pkDeleted && Directory.Exists(mainPKFolder))
                {
                    var directory = new DirectoryInfo(mainPKFolder);

                    // If the directory is empty, delete it. Otherwise, 
                    // it needs to stay in order for other brands to continue to function.
                    if (directory.GetDirectories().Count() == 0)
                    {
                        Directory.Delete(mainPKFolder, true);
                        pkDeleted = true;
                    }
                }

                // Delete all references/versions to the pkVersion provided.
                if (pkDeleted)
                {
                    DeleteVersionEntry(configuratorID, pkVersion);
                }
                // Lookup the version. If the version does not exist for any other brands,
                // the entire version should be removed.
                else if (brandDeleted)
                {
                    // Only the row for this brand is removed. DeleteBrandVersionEntry drops the
                    // whole version once no main rows remain.
                    DeleteBrandVersionEntry(configuratorID, pkVersion, brandName);
                }
            }
            catch (Exception caught)
            {
                var brand = string.IsNullOrEmpty(brandName) ? "Main PK" : brandName;
                PostMessageToLogFile("An error occurred while removing the " + brand + " brand from PK version " + pkVersion + ": " + caught.ToString(), "Autoloader.DeletePK", true);
                // Delete didn't work.
                result = false;
            }

            return result;
        }

        /// <summary>
        /// Removes old PK folders on local file system
        /// where the PK version no longer exists locally in the database.
        /// </summary>
        public void CleanupOldPKFolders()
        {
            try
            {
                PostMessageToLogFile("Attempting cleanup of old PK directories.", "AutoloaderLib.CleanupOldPKFolders", false);

                // Check the rally folder
                string path = Path.Combine(this.RootDirectory, "Configurators\\PP\\PP1");
                if (Directory.Exists(path))
                {
                    // Loop through each PK folder found in this directory
                    foreach (DirectoryInfo dir in new DirectoryInfo(path).GetDirectories("pk*", SearchOption.TopDirectoryOnly))
                    {
                        // Convert folder name to the version number
                        string strVersion = dir.Name.ToLower().Replace("pk", "");
                        int pkVersion = -1;

                        // If the PK was valid, check if it should be removed (PK version doesn't exist)
                        if (int.TryParse(strVersion, out pkVersion) && pkVersion > 0 && (!PKVersionExists(this.ConfiguratorID, pkVersion)))
                        {
                            // Removes folder from file system and database
                            dir.Delete(true);
                            DeleteVersionEntry(this.ConfiguratorID, pkVersion);

                            // Log that the entry was remove and was no longer used in the database
                            PostMessageToLogFile("Cleaned up old PK directory, as no version for it was detected in the local database: " + dir.Name,
                                "AutoloaderLib.CleanupOldPKFolders", false);
                        }
                    }
                }
            }
            catch (Exception caught)
            {
                PostMessageToLogFile("An error occurred with cleaning up old PK directories: " + caught.ToString(), "AutoloaderLib.CleanupOldPKFolders", true);
            }
        }

        /// <summary>
        /// Retrieves a list of all brand names available to the pkVersion provided.
        /// </summary>
        /// <param name="configuratorType">The configurator type where the version exists.</param>
        /// <param name="pkVersion">The PK version to lookup.</param>
        /// <returns>A list of brand names. This list will not contain the main PK.</returns>
        private List<string> GetBrandNamesInPKVersion(Guid configuratorType, int pkVersion, bool skipMainPK)
        {
            var type = GetConfiguratorType(configuratorType);
            return this.GetBrandNamesInPKVersion(type, pkVersion, true);
        }

        /// <summary>
        /// Retrieves a list of all brand names available to the pkVersion provided.
        /// </summary>
        /// <param name="configuratorType">The configurator type where the version exists.</param>
        /// <param name="pkVersion">The PK version to lookup.</param>
        /// <returns>A list of brand names. This list will not contain the main PK.</returns>
        private List<string> GetBrandNamesInPKVersion(int configuratorType, int pkVersion, bool skipMainPK)
        {
            var brands = new List<string>();

            var command = "SELECT BrandName FROM BrandVersions WHERE ConfiguratorType = " + configuratorType + " AND PKVersion = " + pkVersion + " AND BrandPKVersion = " + pkVersion;

            using (var connection = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String))
            {
                connection.Open();
                using (var sqlCommand = DBFactory.GetCommand(this.m_eDataProviderType, command, connection))
                {
                    using (var reader = sqlCommand.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            if (reader[0] != null && reader[0].ToString() != string.Empty)
                            {
                                var brand = reader[0].ToString();
                                // The condition passes for every non-empty name, and empty names
                                // were already skipped above. So the result never contains the
                                // empty main-PK name.
                                if ((skipMainPK && brand != string.Empty) || !skipMainPK)
                                {
                                    brands.Add(brand);
                                }
                            }
                        }
                    }
                }
            }

            return brands;
        }
		
        /// <summary>
        /// Removes broken symbolic links to PK directories
        /// as they may prevent other brand versions from being cleaned off
        /// when their pkversion is released.
        /// </summary>
        /// <param name="pkVersion"></param>
        /// <returns>True on success, false otherwise.</returns>
        public bool DeletePKSymbolicLinks(int pkVersion, string workingPath)
        {
            bool deleteResult = true;
            // Remove any symbolic links
            if (workingPath != null && workingPath.Length > 0)
            {
                try
                {
                    // Only cleanup symbolic links if the specific version they point to was removed
                    if (!Directory.Exists(this.RootDirectory + "\\" + workingPath + "\\PK" + pkVersion.ToString()))
                    {
                        List<string> symlinksToDelete = new List<string>();

                        // Check subdirectories that have pk* pattern e.g.  "PK12321"
                        // This checks brand versions too e.g. PP1\15477\PK12341
                        foreach (string pkDir in Directory.GetDirectories(this.RootDirectory + "\\" + workingPath, "pk*"))
                        {
                            // PK and SubPK check (e.g. PP1\PK*)  (e.g. PP1\15477\*)
                            foreach (string subPkDir in Directory.GetDirectories(pkDir))
                            {
                                // Check to see if the sub directory is a symbolic link and that its target directory doesn't exist
                                DirectoryInfo di = new DirectoryInfo(subPkDir);
                                // Only reparse points (symbolic links and junctions) are
                                // considered. Ordinary brand folders are never collected here.
                                if ((di.Attributes & FileAttributes.ReparsePoint) != 0)
                                {
                                    // The subdirectory is indeed a symlink here
                                    string targetDir = this.GetTargetDir(di);
                                    // An empty target means it could not be resolved. Such links
                                    // are kept, because there is no proof that their target is
                                    // gone.
                                    if (!String.IsNullOrEmpty(targetDir) && !Directory.Exists(targetDir))
                                    {
                                        symlinksToDelete.Add(subPkDir);
                                    }
                                }
                            }
                        }

                        // Paths are collected first and deleted afterwards, so the directory lists
                        // being walked are not changed during enumeration.
                        foreach (string symlinkPathName in symlinksToDelete)
                        {
                            // A non-recursive delete removes only the link entry; nothing is
                            // followed into the target, which no longer exists anyway.
                            Directory.Delete(symlinkPathName);
                            PostMessageToLogFile("Deleted symbolic link : " + symlinkPathName, "AutoloaderLib.DeletePKSymbolicLinks", false);
                        }
                    }
                }
                catch (Exception caught)
                {
                    PostMessageToLogFile("Error deleting symbolic link " + caught.Message + " " + caught.Source, "AutoloaderLib.DeletePKSymbolicLinks", true);
                    deleteResult = false;
                }
            }
            return deleteResult;
        }


        /// <summary>
        /// Gets the symbolic link target directory 
        /// </summary>
        /// Don't change this from using GetTargetDir to using GetFinalPathNameByHandle
        /// unless you test it thoroughly on virutal machines.  
        /// This function getting the path works in cases where
        /// GetFinalPathNameByHandle fails
        /// <param name="directoryInfo"></param>
        /// <returns></returns>
        private string GetTargetDir(DirectoryInfo directoryInfo)
        {
            string targetDir = "";
            try
            {
                // .NET might not support symlinks, so use win32 APIs
                const int FILE_FLAG_OPEN_REPARSE_POINT = 0x00200000;
                const int FILE_FLAG_BACKUP_SEMANTICS = 0x02000000;
                const int OPEN_EXISTING = 3;
                const int FSCTL_GET_REPARSE_POINT = 0x000900A8;

                // FILE_FLAG_BACKUP_SEMANTICS is needed to open a handle to a directory at all.
                // FILE_FLAG_OPEN_REPARSE_POINT opens the link itself instead of following it, so a
                // link whose target is gone can still be opened. Access 0 asks only for metadata,
                // not read rights.
                IntPtr rdr = CreateFile(directoryInfo.FullName,
                        0,
                        0,
                        IntPtr.Zero,
                        OPEN_EXISTING,
                        FILE_FLAG_BACKUP_SEMANTICS | FILE_FLAG_OPEN_REPARSE_POINT,
                        IntPtr.Zero);
                // -1 is INVALID_HANDLE_VALUE, which CreateFile returns on failure. In that case
                // targetDir stays empty and the caller skips the link.
                if (rdr.ToInt32() != -1)
                {
                    int size = Marshal.SizeOf(typeof(AutoloaderLib.REPARSE_GUID_DATA_BUFFER));
                    IntPtr outBuffer = Marshal.AllocHGlobal(size);
                    try
                    {
                        int bytesReturned = 0;
                        // A zero return means the directory is not a reparse point this call can
                        // read. targetDir then stays empty.
                        if (DeviceIoControl(rdr, FSCTL_GET_REPARSE_POINT, IntPtr.Zero, 0, outBuffer, size, out bytesReturned, IntPtr.Zero) != 0)
                        {
                            REPARSE_GUID_DATA_BUFFER buffer = (REPARSE_GUID_DATA_BUFFER)Marshal.PtrToStructure(outBuffer, typeof(REPARSE_GUID_DATA_BUFFER));
                            // Offsets and lengths in the reparse buffer are byte counts, so
                            // Encoding.Unicode turns them into characters: a SubstituteNameLength
                            // of 40 gives a 20-character path.
                            targetDir = System.Text.Encoding.Unicode.GetString(buffer.PathBuffer, buffer.SubstituteNameOffset + 4, (int)buffer.SubstituteNameLength);
                            // The substitute name uses the NT "\??\" prefix, which
                            // Directory.Exists does not accept. Stripping it turns
                            // "\??\C:\Data\PK5" into "C:\Data\PK5".
                            if (targetDir.StartsWith("\\??\\"))
                            {
                                targetDir = targetDir.Substring("\\??\\".Length);
                            }
                        }
                    }
                    catch { }
                    // The buffer and handle are released after the inner catch, so a parse failure
                    // inside the try does not leak them.
                    Marshal.FreeHGlobal(outBuffer);
                    CloseHandle(rdr);
                }
            }
            catch { }
            return targetDir;
        }

        /// <summary>
        /// Gets file system last accessed date by calling a special file
        /// that is accessed/read for this purpose.
        /// </summary>
        /// <param name="pkVersion"></param>
        /// <param name="workingPath"></param>
        /// <returns>DateTime.MinValue when file can't be read</returns>
        private DateTime GetFileSystemAccessedDate(int pkVersion, string workingPath)
        {
            DateTime retVal = DateTime.MinValue;
            // The file is read from the main version folder, not from a brand subfolder.
            string filePath = this.RootDirectory + "\\" + workingPath + "\\PK" + pkVersion.ToString() + "\\pk_access.txt";
            if (File.Exists(filePath))
            {
                // Date format is yyyy-MM-dd (e.g. 2011-07-21)
                StreamReader sr = new StreamReader(filePath);
                string dtStr = sr.ReadLine();
                sr.Close();

                try
                {
                    // Only the first line is parsed, and only in the exact yyyy-MM-dd form.
                    // Anything else leaves DateTime.MinValue, like a missing file does.
                    retVal = DateTime.ParseExact(dtStr, "yyyy-MM-dd", CultureInfo.InvariantCulture);
                }
                catch { }
            }
            return retVal;
        }

        /// <summary>
        /// Removes a PK version in the "versions" table in the local database
        /// </summary>
        /// <param name="configuratorID"></param>
        /// <param name="pkVersion"></param>
        private void DeleteVersionEntry(Guid configuratorID, int pkVersion)
        {
            using (DbConnection connection = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String))
            {
                connection.Open();

                // This stays -1 when the configurator ID has no row in Configurators. The
                // type-scoped deletes below then match nothing, while the versions row is still
                // removed.
                int configuratorType = -1;
                string deleteString = "SELECT ConfiguratorType FROM Configurators WHERE ConfiguratorID = @ConfiguratorID";

                using (DbCommand command = DBFactory.GetCommand(this.DataProviderType, deleteString, connection))
                {
                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@ConfiguratorID", configuratorID));
                    DbDataReader reader = command.ExecuteReader();
                    // Need to get configurator type from Configurators table
                    if (reader.Read())
                    {
                        configuratorType = reader.GetInt32(0);
                    }
                    reader.Close();
                }

                // Remove versions entry
                deleteString = "DELETE FROM versions where configuratorID = @ConfiguratorID AND pkversion = @PKVersion";
                using (DbCommand command = DBFactory.GetCommand(this.DataProviderType, deleteString, connection))
                {
                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@ConfiguratorID", configuratorID));
                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@PKVersion", pkVersion));

                    command.ExecuteNonQuery();
                }
                // Remove PKDLLList entry
                deleteString = "DELETE FROM PKDLLList WHERE PKVersion = @PKVersion AND ConfiguratorType = @ConfiguratorType";
                using (DbCommand command = DBFactory.GetCommand(this.DataProviderType, deleteString, connection))
                {
                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@PKVersion", pkVersion));
                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@ConfiguratorType", configuratorType));

                    command.ExecuteNonQuery();
                }

                // Remove BrandVersions entry
                deleteString = "DELETE FROM BrandVersions WHERE PKVersion = @PKVersion AND ConfiguratorType = @ConfiguratorType";
                using (DbCommand command = DBFactory.GetCommand(this.DataProviderType, deleteString, connection))
                {
                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@PKVersion", pkVersion));
                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@ConfiguratorType", configuratorType));

                    command.ExecuteNonQuery();
                }

                // Remove PKDependencies entries
                deleteString = "DELETE FROM PKDependencies WHERE PKVersion = @PKVersion AND ConfiguratorType = @ConfiguratorType";
                using (DbCommand command = DBFactory.GetCommand(this.DataProviderType, deleteString, connection))
                {
                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@PKVersion", pkVersion));
                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@ConfiguratorType", configuratorType));

                    command.ExecuteNonQuery();
                }

                connection.Close();
            }
        }

        private void DeleteBrandVersionEntry(Guid configuratorID, int pkVersion, string brandName)
        {
            using (DbConnection connection = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String))
            {
                connection.Open();
                // Remove BrandVersions entry
                var deleteString = "DELETE FROM BrandVersions WHERE BrandPKVersion = " + pkVersion + " AND PKVersion = " + pkVersion + " AND BrandName = @BrandName"
                    + " AND ConfiguratorType = " + GetConfiguratorType(configuratorID);

                using (DbCommand command = DBFactory.GetCommand(this.DataProviderType, deleteString, connection))
                {
                    // A null brand is matched as an empty BrandName, the row form
                    // GetBrandNamesInPKVersion treats as the main PK.
                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@BrandName", brandName ?? string.Empty));
                    command.ExecuteNonQuery();
                }

                // Delete main pk version in the version table if all it's brandversions were deleted
                deleteString = "Select COUNT(PKVersion) FROM BrandVersions WHERE BrandPKVersion = " + pkVersion + " AND BrandPKVersion = PKVersion";
                int result = -1;
                using (DbCommand command = DBFactory.GetCommand(this.DataProviderType, deleteString, connection))
                {
                    result = (int)command.ExecuteScalar();
                }

                // Zero remaining main rows means nothing refers to the version any more, so every
                // table entry for it is removed.
                if (result == 0)
                {
                    DeleteVersionEntry(configuratorID, pkVersion);
                }
            }
        }

        /// <summary>
        /// Removes entries in the PKDLLList table that don't have a corresponding PK version
        /// </summary>
        public void CleanupPKDLLList()
        {
            using (DbConnection connection = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String))
            {
                connection.Open();

                // Remove any PKDLLList entries that don't have a PK version in the PK versions listing
                string cleanupString = "DELETE FROM PKDLLList WHERE PKVersion NOT IN (SELECT pkversion FROM versions)";

                using (DbCommand command = DBFactory.GetCommand(this.DataProviderType, cleanupString, connection))
                {
                    command.ExecuteNonQuery();
                }

                cleanupString = "DELETE FROM BrandVersions WHERE PKVersion NOT IN (SELECT pkversion FROM versions)";

                using (DbCommand command = DBFactory.GetCommand(this.DataProviderType, cleanupString, connection))
                {
                    command.ExecuteNonQuery();
                }

                // Remove PKDependencies that don't have PK version in  PK versions listing
                cleanupString = "DELETE FROM PKDependencies WHERE PKVersion NOT IN (SELECT pkversion FROM versions)";

                using (DbCommand command = DBFactory.GetCommand(this.DataProviderType, cleanupString, connection))
                {
                    command.ExecuteNonQuery();
                }

                connection.Close();
            }
        }

        /// <summary>
        /// Function that checks the database if a PK Version exists
        /// </summary>
        /// <param name="pkVersion"></param>
        /// <returns></returns>
        private bool PKVersionExists(Guid configuratorID, int pkVersion)
        {
            bool foundVersion = false;

            DbDataReader reader = null;
            DbConnection connection = null;
            try
            {
                string commandString = "SELECT 1 from versions where configuratorID = " + DBFactory.GetGuidSyntax(this.DataProviderType, configuratorID) + " and pkversion = " + pkVersion;

                connection = DBFactory.GetConnection(this.DataProviderType, Connection_String);
                connection.Open();

                using (DbCommand command = DBFactory.GetCommand(this.DataProviderType, commandString, connection))
                {
                    reader = command.ExecuteReader();
                    if (reader.Read())
                    {
                        foundVersion = true;
                    }
                }
            }
            finally
            {
                if (reader != null)
                {
                    reader.Dispose();
                }
                // The connection is closed here even when the query throws, so connections are not
                // left open on error.
                connection.Close();
            }

            return foundVersion;
        }

        /// <summary>
        /// Gets the working path for a configurator ID and PK version
        /// </summary>
        /// <param name="configuratorID"></param>
        /// <param name="pkVersion"></param>
        /// <returns></returns>
        public string GetWorkingPath(Guid configuratorID, int pkVersion)
        {
            string path = null;

            DbDataReader reader = null;
            DbConnection connection = null;
            try
            {
                string commandString = "SELECT WorkingPath from versions where configuratorID = " + DBFactory.GetGuidSyntax(this.DataProviderType, configuratorID) + " and pkversion = " + pkVersion;

                connection = DBFactory.GetConnection(this.DataProviderType, Connection_String);
                connection.Open();

                using (DbCommand command = DBFactory.GetCommand(this.DataProviderType, commandString, connection))
                {
                    reader = command.ExecuteReader();
                    if (reader.Read() && !reader.IsDBNull(0))
                    {
                        path = reader.GetString(0);
                    }
                }
            }
            finally
            {
                if (reader != null)
                {
                    reader.Dispose();
                }
                connection.Close();
            }

            return path;
        }

        /// <summary>
        /// Removes all items in the parameter "remove" list within the source list
        /// </summary>
        /// <param name="source"></param>
        /// <param name="remove"></param>
        /// <returns></returns>
        private List<int> RemoveItems(List<int> source, List<int> remove)
        {
            foreach (int item in remove)
            {
                source.Remove(item);
            }

            return source;
        }


        /// <summary>
        /// Set access dates on all existing PKs to current date
        /// </summary>
        public void SetAllPKLastAccessedDates()
        {
            DbConnection connection = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String);
            connection.Open();
            // The date is formatted with the invariant culture, so the text matches MM/dd/yyyy
            // whatever the machine locale. Only rows with no date are set, so existing access
            // dates are kept.
            string commandString = "update versions set lastaccessed = " + DBFactory.GetDateSyntax(this.m_eDataProviderType, DateTime.Today.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)) + " where lastaccessed IS NULL";
            using (DbCommand command = DBFactory.GetCommand(this.DataProviderType, commandString, connection))
            {
                command.ExecuteNonQuery();
            }
            connection.Close();
        }

        /// <summary>
        /// Checks to see if PK management is on or off for automatically removing old PKs and how
        /// Many days to leave PKs before they are eligible for removal.
        /// </summary>
        /// <param name="rootDirectory"></param>
        /// <returns></returns>
        public bool AutoPKManagementEnabled(string rootDirectory, out int daysToKeepPK, bool runningOnTerminalServerMachine)
        {
            bool returnVal = false;
            daysToKeepPK = 0;

            // read properties.xml directly to avoid registering and initializing properties
            try
            {
                if (System.IO.File.Exists(rootDirectory + "\\" + "Properties.xml"))
                {
                    XmlDocument appProps = new XmlDocument();
                    appProps.Load(rootDirectory + "\\" + "Properties.xml");

                    // A missing node or a non-boolean value throws, is logged, and leaves
                    // management off with 0 days.
                    if (bool.Parse(appProps.SelectSingleNode("AppPreferences").SelectSingleNode("AutomatedPKManagementEnabled").InnerText))
                    {
                        int.TryParse(appProps.SelectSingleNode("AppPreferences").SelectSingleNode("DaysToKeepPK").InnerText, out daysToKeepPK);
                        // A setting of 0 days or an unparsable value keeps management off even
                        // when it is enabled.
                        if (daysToKeepPK > 0)
                        {
                            returnVal = true;
                        }
                    }
                }
            }
            catch (Exception caught)
            {
                this.PostMessageToLogFile("Error reading properties.xml " + caught.Message + " " + caught.Source, "AutoloaderLib.AutoPKManagementEnabled", false);
            }

            // are we interested too in running the rest of PK management for terminal server users as well
            try
            {
                // On terminal servers this setting overrides the file and turns management on,
                // even if the file had it off.
                if (runningOnTerminalServerMachine && this.m_bEnablePKManagementOnTerminalServers && this.m_iDaysToKeepPKThatIsNotBeingUsedOnTerminalServers > 0)
                {
                    daysToKeepPK = this.m_iDaysToKeepPKThatIsNotBeingUsedOnTerminalServers;
                    returnVal = true;
                }
            }
            catch (Exception caught)
            {
                this.PostMessageToLogFile("Error setting DaysToKeepPK by DaysToKeepPKThatIsNotBeingUsedOnTerminalServers " + caught.Message + " " + caught.Source, "AutoloaderLib.AutoPKManagementEnabled", false);
            }

            return returnVal;
        }

        #endregion

        #region .NET Framework Version Methods
        /// <summary>
        /// This gets the value from flag released 'Release' in flag 4.5 if .NET 4.5 is installed,
        /// or -1 if it is not installed.
        /// </summary>
        /// <returns></returns>
        private int Get45KeyFromRegistry()
        {
            // OpenRemoteBaseKey with an empty machine name opens the local machine hive.
            // OpenSubKey returns null when the key is absent.
            using (RegistryKey ndpKey = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, "").OpenSubKey(@"SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full\"))
            {
                if (ndpKey != null)
                {
                    object value = ndpKey.GetValue("Release");
                    if (value != null)
                    {
                        int val = Convert.ToInt32(value);
                        // A Release value of 0 or less is reported as -1, the same as not
                        // installed.
                        if (val > 0) return val;
                    }
                }
            }
            return -1;
        }
        #endregion
        #endregion

        #region Public Methods



        /// <summary>
        /// Downloads all localization data stored in the db
        /// </summary>
        /// <returns></returns>
        public bool DownloadAllLocalizationDBEntries()
        {
            if (m_oDataAccessModule == null) InitDataAccessModule();

            // Gets List of <Localization>.
            LocalizationList oList = new LocalizationList();

            string serializedObject;

            AutoloaderReturnCode returnCode = m_oDataAccessModule.DownloadListOfLocalizationDBEntries(this.UpdateServer, this.SessionID, out serializedObject);

            if (returnCode == AutoloaderReturnCode.Success)
            {
                // Deserialize the List<Lcalization> and store in local list
                oList.LoadSerialization(serializedObject);
                string connectionString = this.Connection_String;

                // Store in local database, erase current entries first
                using (DbConnection connection = DBFactory.GetConnection(this.m_eDataProviderType, connectionString))
                {
                    connection.Open();
                    // The delete and all inserts commit together. If any insert fails, the
                    // transaction is disposed uncommitted and the previous rows remain.
                    using (DbTransaction transaction = connection.BeginTransaction())
                    {
                        // Runs string "delete" for deleting all entries in the Localization table
                        // Deletes entire db contents
                        string deleteString = "delete from Localizations";
                        // Executes the command and returns the number of rows affected.
                        using (DbCommand command = DBFactory.GetCommand(this.m_eDataProviderType, deleteString, connection, transaction))
                        {
                            command.ExecuteNonQuery();
                        }


                        // Add new Localization entries
                        foreach (Localization lcldata in oList)
                        {
                            // Creates command to send to Database, using specified sql string.
                            using (DbCommand command = DBFactory.GetCommand(this.m_eDataProviderType, "INSERT INTO Localizations (LCID, CultureName, DisplayName, IsParent, ParentID) VALUES (@LCID, @CultureName, @DisplayName, @IsParent, @ParentID)"
                                    , connection, transaction))
                            {
                                command.CommandType = System.Data.CommandType.Text;

                                command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@LCID", lcldata.LCID));
                                command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@CultureName", lcldata.CultureName));

                                // DisplayName Property is nullable, DBNull.Value must be used to set as null.
                                if (!string.IsNullOrEmpty(lcldata.DisplayName))
                                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@DisplayName", lcldata.DisplayName));
                                else
                                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@DisplayName", DBNull.Value));

                                command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@IsParent", lcldata.IsParent));

                                // ParentID Property is nullable, DBNull.Value must be used to set as null.
                                if (lcldata.ParentID > 0)
                                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@ParentID", lcldata.ParentID));
                                else
                                    command.Parameters.Add(DBFactory.GetParameter(this.DataProviderType, "@ParentID", DBNull.Value));

                                command.ExecuteNonQuery();
                            }
                        }

                        transaction.Commit();
                    }
                    connection.Close();
                }

                return true;
            }
            else
            {
                // An IncompatibleVersion result is logged without raising an alert. Every other
                // failure alerts.
                bool doAlert = returnCode != AutoloaderReturnCode.IncompatibleVersion;
                oLogUtil.PostMessage(string.Format("Failed to get the list of localizations from the server {0} Return Code is: {1}", this.UpdateServer, returnCode)
                    , "AutoloaderLib.DownloadAllLocalizationDBEntries", doAlert);
                return false;
            }
        }



        /// <summary>
        /// Checks whether the microsoft dot net required version(s) are installed.
        /// Returns true if an update is required.
        /// Returns false if no updates are required.
        /// </summary>
        /// <returns></returns>
        public bool CheckDotNetUpdateRequired()
        {
            DotNetVersionData versionData;
            bool unsupportedOperationSystem;
            return this.CheckDotNetUpdateRequired(out versionData, out unsupportedOperationSystem);
        }

        /// <summary>
        /// Checks if dot net needs to be updated, and returns what version is required to be installed.
        /// This function does not prompt if the user will continue if the .net needs to be updated but
        /// simply returns a true/false value.
        /// </summary>
        /// <returns></returns>
        public bool CheckDotNetUpdateRequired(out DotNetVersionData VersionData, out bool unsupportedOperationSystem)
        {
            bool updatesNeeded = false;
            unsupportedOperationSystem = false;
            try
            {
                // VersionData is assigned inside the try so it is definitely set before any
                // return. The catch always rethrows, so it needs no assignment there.
                VersionData = null;
                DotNetVersionDataList requiredVersions;

                // Get the required .Net Version.
                if (GetRequiredDotNetVersions(out requiredVersions))
                {
                    foreach (DotNetVersionData versionData in requiredVersions)
                    {
                        bool isOSUnsupported;
                        bool isDotNetInstalled = DotNetVersionInstalled(versionData, out isOSUnsupported);

                        // An unsupported OS stops the check at once and reports that no update is
                        // needed, even if earlier entries were missing.
                        if (isOSUnsupported)
                        {
                            unsupportedOperationSystem = true;
                            return false;
                        }
                        // Only the first missing version is returned. The rest of the list is not
                        // checked.
                        if (isDotNetInstalled == false)
                        {
                            VersionData = versionData;
                            updatesNeeded = true;
                            PostMessageToLogFile(".NET version " + versionData.TargetVersion + " was not found. User will be prompted to install.", "Autoloader.CheckDotNetUpdateRequired", true);
                            break;
                        }
                    }
                }
                else
                {
                    updatesNeeded = false;
                    PostMessageToLogFile(".NET requirements could not be obtained from the server.", "Autoloader.CheckDotNetUpdateRequired", true);
                    // This exception is caught by the catch below and rethrown wrapped, so callers
                    // always get the wrapped form, with errors logged twice.
                    throw new Exception(".NET requirements could not be obtained from the server.");
                }
            }
            catch (Exception caught)
            {
                updatesNeeded = false;
                PostMessageToLogFile("Error processing microsoft dot net installed versions: " + caught.Message + Environment.NewLine + caught.Source + Environment.NewLine + caught.StackTrace, "Autoloader.CheckDotNetUpdateRequired", true);
                throw new Exception("Error processing microsoft dot net installed versions.", caught);
            }

            return updatesNeeded;
        }


        /// <summary>
        /// Gets the list of required microsoft dot net versions to launch this application.
        /// </summary>
        /// <param name="VersionData"></param>
        /// <returns></returns>
        private bool GetRequiredDotNetVersions(out DotNetVersionDataList VersionData)
        {
            if (m_oDataAccessModule == null) InitDataAccessModule();
            // Temp Data.
            VersionData = new DotNetVersionDataList();

            string output;
            AutoloaderReturnCode returnCode = m_oDataAccessModule.GetRequiredDotNetVersions(this.UpdateServer, this.SessionID, out output);

            if (returnCode == AutoloaderReturnCode.Success)
            {
                VersionData.LoadSerialization(output);
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get the required dot net version information from server " + UpdateServer,
                    "AutoloaderLib.GetRequiredDotNetVersions", true);
                return false;
            }
        }



        /// <summary>
        /// Checks to see if any of the applications need to be installed. This caches the list of applications that
        /// must be installed (Installs) so that the next call to InstallApplicationOnDemand has it.
        /// </summary>
        /// <param name="Installs"></param>
        /// <returns>True if any of the applications need to be installed, false otherwise</returns>
        private bool CheckApplicationInstalls(ref ApplicationInstalls Installs)
        {
            bool installsNeeded = false;
            PostMessageToLogFile("Start - Downloading list of applications to install from server", "CheckInstalledApplications", false);
            string listAppInstallData;

            // User_ID must be a valid GUID string. new Guid throws otherwise.
            AutoloaderReturnCode returnCode = DataAccessModule.DownloadListOfApplicationInstalls(this.UpdateServer, this.SessionID, new Guid(this.User_ID), out listAppInstallData);

            if (returnCode == AutoloaderReturnCode.Success)
            {
                PostMessageToLogFile("End - Downloading list of applications to install from server", "CheckInstalledApplications", false);
                if (!string.IsNullOrEmpty(listAppInstallData))
                {
                    // Installs is replaced only on a successful, non-empty download. Otherwise the
                    // caller's existing value is left unchanged.
                    Installs = new ApplicationInstalls();
                    Installs.LoadSerialization(listAppInstallData);

                    // Check each application to not only see if they are installed already, but if there is an associated file 
                    // with the install in the list of files in the microsoft dot net information that needs updated. If there is
                    // a microsoft file, skip this application because after .NET is updated, the update check will come back around and cache the application installs
                    // that weren't checked due to the dot net update needing to be done first.
                    for (int index = Installs.Count - 1; index >= 0; index--)
                    {
                        ApplicationInstall install = Installs[index];
                        PostMessageToLogFile("Checking application " + install.FileName, "CheckInstalledApplications", false);

                        // We only want to install applications that can be installed by users depending on their user level.
                        if (AdminCheck(install.RequireAdmin))
                        {
                            // Entries already installed, or ones the user declined, are dropped
                            // too, so the cached list holds only installs still to offer.
                            if (!ApplicationInstalled(install) && !DoNotAskToInstallApplication(install))
                            {
                                PostMessageToLogFile(install.FileName + " can be installed", "CheckInstalledApplications", false);
                                installsNeeded = true;
                            }
                            else
                                Installs.RemoveAt(index);
                        }
                        else
                            Installs.RemoveAt(index);
                    }
                }
            }
            else
            {
                PostMessageToLogFile("Failed to download list of applications from server, rc=" + returnCode.ToString(), "CheckInstalledApplications", false);
            }

            return installsNeeded;
        }
        #endregion

    }
}
