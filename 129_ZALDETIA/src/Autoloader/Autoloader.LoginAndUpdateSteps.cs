// Added: members of the Autoloader that its other pieces call and no file held, written from their callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.AutoloaderLib;

namespace ZALDETIA.Autoloader
{
    public partial class Autoloader
    {
        /// <summary>
        /// Signs in at the secure service. With no credentials and a user at hand it asks for them.
        /// OK on success, No when the server refuses them, Cancel when the user gives none.
        /// </summary>
        private DialogResult DoLogin(string sUsername, string sPassword)
        {
            if (string.IsNullOrEmpty(sUsername) && string.IsNullOrEmpty(sPassword) && !IsSilentMode
                && !AskForCredentials(ref sUsername, ref sPassword))
            {
                return DialogResult.Cancel;
            }

            Guid gUserID = Guid.Empty;
            string sSessionID = string.Empty;
            DateTime dtPasswordExpires = DateTime.MaxValue;
            try
            {
                if (!oAutoloaderLib.DataAccessModule.AuthenticateUserSimple(sUsername, sPassword, ref gUserID, ref sSessionID,
                    oAutoloaderLib.WebAuthenticationKey, ref dtPasswordExpires))
                {
                    return DialogResult.No;
                }
            }
            catch (Exception ex)
            {
                oAutoloaderLib.PostMessageToLogFile(ex.Message, "Autoloader.DoLogin", true);
                return DialogResult.No;
            }

            Username = sUsername;
            Password = sPassword;
            UserID = gUserID;
            SessionID = sSessionID;
            PasswordExpirationDate = dtPasswordExpires;
            oAutoloaderLib.User_ID = gUserID.ToString();
            oAutoloaderLib.SessionID = sSessionID;
            oAutoloaderLib.Username = sUsername;
            oAutoloaderLib.Password = sPassword;
            return DialogResult.OK;
        }

        private static bool AskForCredentials(ref string sUsername, ref string sPassword)
        {
            using (Form oForm = new Form { Text = "Autoloader", Width = 300, Height = 150, FormBorderStyle = FormBorderStyle.FixedDialog })
            {
                TextBox txtUser = new TextBox { Left = 10, Top = 10, Width = 260 };
                TextBox txtPassword = new TextBox { Left = 10, Top = 40, Width = 260, UseSystemPasswordChar = true };
                Button btnOK = new Button { Text = "OK", Left = 110, Top = 75, DialogResult = DialogResult.OK };
                Button btnCancel = new Button { Text = "Cancel", Left = 195, Top = 75, DialogResult = DialogResult.Cancel };
                oForm.Controls.AddRange(new Control[] { txtUser, txtPassword, btnOK, btnCancel });
                oForm.AcceptButton = btnOK;
                oForm.CancelButton = btnCancel;
                if (oForm.ShowDialog() != DialogResult.OK)
                    return false;
                sUsername = txtUser.Text;
                sPassword = txtPassword.Text;
                return true;
            }
        }

        /// <summary>
        /// Reads the manifest that SetupManifestFiles wrote and sets the update flags and the PK version from it.
        /// </summary>
        private void ProcessManifest()
        {
            XmlDocument oManifest = new XmlDocument();
            oManifest.Load(Path.Combine(RootDirectory, "AutoloaderManifest.xml"));
            TraverseManifest(oManifest.DocumentElement);
            // The PK version the manifest offers, and the server's record of it (its version ID, working path, types, DLL
            // list and dependencies), which an update of the configurator or the PK installs and records.
            PKVersion = ProductKnowledgeVersion;
            if (IsUpdateConfigurator || IsUpdatePK)
                oAutoloaderLib.GetConfiguratorVersionID(ref ConfiguratorVersionID, ref ConfiguratorPath, ConfiguratorID, ConfiguratorVersion, PKVersion, ref LocalDataAccessType,
                    ref PKType, ref IncrementalPKType, ref m_oPKDLLInfo, ref m_sPKDLLListXML, ref CompiledDLLType, ref m_lPKDependencies, ref m_dtPKReleaseDate);
        }

        /// <summary>
        /// Asks the server for the brands of the PK version and finds those not yet on this machine;
        /// true when the configurator or any brand needs an update.
        /// </summary>
        private bool CheckConfiguratorOrPKUpdate(bool newWay, bool CheckPK, FileStructList PKFileList,
            out BrandVersionList BrandVersions, out BrandVersionList MissingBrands, ref bool ServerInformationRetrieved)
        {
            BrandVersions = new BrandVersionList();
            MissingBrands = new BrandVersionList();
            if (!oAutoloaderLib.GetBrandVersions(ref BrandVersions, ConfiguratorID, PKVersion, UserID))
            {
                ServerInformationRetrieved = false;
                return false;
            }
            if (!CheckPK || oAutoloaderLib.IsPKExist(ConfiguratorPath, PKVersion, BrandVersions, out MissingBrands, null))
            {
                return IsUpdateConfigurator;
            }
            return oAutoloaderLib.ProcessBrandManifests(ConfiguratorID, ConfiguratorVersion, PKVersion, PKFileList, BrandVersions,
                GetMissingBrandIDs(MissingBrands), ConfiguratorPath);
        }

        /// <summary>
        /// The IDs of the brands missing here; null when no list of missing brands is given (the whole version is
        /// missing), which the library's calls take for all brands.
        /// </summary>
        private static List<int> GetMissingBrandIDs(BrandVersionList MissingBrands)
        {
            if (MissingBrands == null)
                return null;
            List<int> lBrandIDs = new List<int>();
            foreach (BrandVersion oBrand in MissingBrands)
                lBrandIDs.Add(oBrand.BrandID);
            return lBrandIDs;
        }

        /// <summary>
        /// A database whose XML patch files are missing here is taken again.
        /// </summary>
        private void CheckDBIntegrationSupportFiles()
        {
            IsUpdateDBIntegration |= SupportFilesMissing(alDBIntegrationXml);
        }

        private void CheckBrandedDatabaseSupportFiles()
        {
            IsUpdateBrandedDatabases |= SupportFilesMissing(BrandedDatabasesXml);
        }

        private bool SupportFilesMissing(ArrayList alXmlFiles)
        {
            foreach (object oFile in alXmlFiles)
            {
                if (!File.Exists(RootDirectory + "\\" + oFile.ToString().TrimStart('\\')))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Logs which parts of the installation this pass updates.
        /// </summary>
        private void WriteOverview()
        {
            oAutoloaderLib.PostMessageToLogFile(string.Format(
                "Update overview: Configurator={0}, PK={1} (version {2}), ReportingDB={3}, CenterpointDB={4}, DBIntegration={5}, BrandedDatabases={6}, SqlToAccess={7}, ZipFiles={8}, ApplicationFiles={9}",
                IsUpdateConfigurator, IsUpdatePK, PKVersion, IsUpdateRepotingDB, IsConvertCenterpointDB, IsUpdateDBIntegration,
                IsUpdateBrandedDatabases, bUpdateSqlToAccessDatabases, bUpdateZipFiles, alFiles.Count), "Autoloader.WriteOverview");
        }

        private static long TotalFileSize(FileStructList FileList)
        {
            long lTotal = 0;
            foreach (FileStruct oFile in FileList)
                lTotal += oFile.FileSize;
            return lTotal;
        }

        /// <summary>
        /// True when the server holds every database of the list that is to be taken anew.
        /// </summary>
        private bool CheckForDatabaseUpdate(AutoloaderStatusThreadHelper ThreadHelper, bool newWay, DBStruct[] Databases, ArrayList XmlPatches)
        {
            return DoesDatabaseExist(newWay, true, Databases);
        }

        /// <summary>
        /// Removes PK versions the update server no longer allows from the data cache.
        /// </summary>
        private void PerformPKManagement(AutoloaderStatusThreadHelper ThreadHelper)
        {
            if (oAutoloaderLib.DataCacheEnabled)
            {
                DeletePKOutOfCache();
            }
        }

        /// <summary>
        /// The files and folders named, one a line relative to the root, in RemoveFiles.txt.
        /// </summary>
        private List<FileInfoToDelete> GetSpecifiedFilesToDelete()
        {
            List<FileInfoToDelete> lFiles = new List<FileInfoToDelete>();
            string sListFile = Path.Combine(RootDirectory, RemoveFileName);
            if (File.Exists(sListFile))
            {
                foreach (string sLine in File.ReadAllLines(sListFile))
                {
                    if (sLine.Trim().Length == 0)
                        continue;
                    string sPath = RootDirectory + "\\" + sLine.Trim().TrimStart('\\');
                    if (File.Exists(sPath))
                        lFiles.Add(new FileInfoToDelete(sPath, true));
                    else if (Directory.Exists(sPath))
                        lFiles.Add(new FileInfoToDelete(sPath, false));
                }
            }
            return lFiles;
        }

        private static void DeleteDirectoryRecursively(DirectoryInfo Directory)
        {
            if (!Directory.Exists)
                return;
            foreach (FileInfo oFile in Directory.GetFiles("*", SearchOption.AllDirectories))
                oFile.Attributes = FileAttributes.Normal;
            Directory.Delete(true);
        }

        /// <summary>
        /// Takes the latest Centerpoint database from the server in place of the local one.
        /// </summary>
        private bool GetCenterpointDB(AutoloaderStatusThreadHelper ThreadHelper, bool newWay, int Version)
        {
            DownloadSources source;
            bool bRet = GetDatabaseMdb(ThreadHelper, newWay, "\\" + oAutoloaderLib.CenterpointDatabaseFileName, Version.ToString(), true,
                string.Empty, RunningFromService, out source);
            oAutoloaderLib.PostMessageToLogFile((bRet ? "Bring down Centerpoint DB successful" : "Failed to bring down the Centerpoint database") +
                " [Download Source: " + source + "]", "Autoloader.GetCenterpointDB", !bRet);
            return bRet;
        }

        private void ApplyDBSchemaUpdateCallback(int Set, int Version)
        {
            oAutoloaderLib.PostMessageToLogFile("Applying schema update " + Set + "-" + Version, "Autoloader.ApplyDBSchemaUpdateCallback", false);
        }

        private bool GetPKVersionInformation(Guid configuratorID, int configuratorVersion, int pkVersion, ref Guid ReportVersion,
            ref string configuratorPath, ref int maxCollectionNumber, ref int minCollectionNumber, ref int minPK, ref int maxPK, ref DateTime pubDate)
        {
            return oAutoloaderLib.GetPKVersionInformation(ref ReportVersion, ref configuratorPath, configuratorID, configuratorVersion, pkVersion,
                ref LocalDataAccessType, ref PKType, ref IncrementalPKType, ref CompiledDLLType, ref pubDate);
        }

        /// <summary>
        /// Takes the files of a prerequisite PK version for the given brands.
        /// </summary>
        private bool GetPKData(AutoloaderStatusThreadHelper ThreadHelper, int pkVersion, int configuratorType, List<int> Brands, bool IsPKUpdate)
        {
            BrandVersionList oBrandVersions = new BrandVersionList();
            BrandVersionList oMissingBrands;
            if (!oAutoloaderLib.GetBrandVersions(ref oBrandVersions, ConfiguratorID, pkVersion, UserID))
                return false;
            if (oAutoloaderLib.IsPKExist(ConfiguratorPath, pkVersion, oBrandVersions, out oMissingBrands, Brands))
                return true;
            FileStructList oPKFiles = new FileStructList();
            if (!oAutoloaderLib.ProcessBrandManifests(ConfiguratorID, ConfiguratorVersion, pkVersion, oPKFiles, oBrandVersions,
                GetMissingBrandIDs(oMissingBrands), ConfiguratorPath))
                return false;
            return GetPKFiles(ThreadHelper, true, oPKFiles, oBrandVersions, oMissingBrands,
                m_lAutoloaderUpdateRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.PK)), pkVersion, IsPKUpdate);
        }
    }
}
