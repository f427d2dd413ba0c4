/*
 * Merges and versions database tables, unzips downloaded PK archives and chunked file lists into
 * the install tree, and tracks download attempts in an XML status file under the root directory.
 * Database work goes through DBFactory, which picks a provider from a database path and supplies
 * connections, commands, adapters and command builders. Changes are made in DataSets and written
 * back with adapter Update calls. The unzip methods read from TempDirectory, write below
 * RootDirectory, and report progress to the UI through RunDelegateOnThreadedUI and the shared
 * m_oDownloadInfo counter. MethodToDownload and UpdateNumberOfTrial share the trial counter in
 * AutoloaderStatus.xml, and most failures are logged through oAutoloaderLib and returned as false
 * rather than thrown.
 */
using System;
using System.Diagnostics;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Data;
using System.Xml;
using System.Windows.Forms;
using System.IO;
using System.Reflection;
using System.Text;
using ADODB;
using ADOX;
using Ionic.Zip;
using System.Linq;
using System.Globalization;
using System.Data.Common;
using System.Collections.Generic;
using ZALDETIA.AutoloaderLib.SharedCenterPoint;
using System.Data.SQLite;
using System.Security.Cryptography;
using System.ServiceModel;
using System.Management;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.AutoloaderLib.Resources;
using ZALDETIA.AutoloaderLib.Shared;

namespace ZALDETIA.Autoloader
{
    public partial class Autoloader
    {
        /// <summary>
        /// Merges the access table - Allows for a single SQLite Table to be merged with an update version of it
        /// without removing the current values.
        /// </summary>
        /// <remarks>Must be a single Primary key tables or the merge will not work correctly.
        /// Only merge tables without data that is in the database applications such as the system tables (DBVersion, Components)
        /// </remarks>
        /// <param name="TableName"></param>
        /// <param name="FullGuidDBPath"></param>
        /// <param name="DestConn"></param>
        /// <param name="db"></param>
        /// <param name="RelativePath"></param>
        private void MergeAccessTable(string TableName, String FullGuidDBPath, IDbConnection DestConn, DBStruct db, string RelativePath)
        {
            // The source connection is opened here and closed in the finally block. DestConn
            // belongs to the caller and is not closed by this method.
            IDbConnection conn = null;
            // The provider type comes from FullGuidDBPath, while the source connection string is
            // built from RelativePath and db.Password. The same provider type drives the commands
            // on both the source connection and DestConn.
            DataProviderType dataProviderType = DBFactory.GetDataProviderType(FullGuidDBPath);
            try
            {
                conn = DBFactory.GetConnection(dataProviderType, oAutoloaderLib.BuildSQLToAccessDBConnection(RelativePath, db.Password));
                conn.Open();
                // Every column of the named table is read. The same statement is reused against
                // DestConn, so both DataSets are loaded with the same shape.
                String strSQL = "select * from " + TableName;

                using (var SelComm = DBFactory.GetCommand(dataProviderType, strSQL, conn))
                {
                    SelComm.CommandType = CommandType.Text;
                    using (var SelAdap = DBFactory.GetDataAdapter(dataProviderType, SelComm))
                    {
                        var dse = new DataSet();
                        // All source rows are loaded into memory, so the whole table is held in
                        // the DataSet for the merge.
                        SelAdap.Fill(dse, TableName);
                        var dtSource = dse.Tables[0];
                        #region Open Dest Table
                        using (var UpdComm = DBFactory.GetCommand(dataProviderType, strSQL, DestConn))
                        {
                            UpdComm.CommandType = CommandType.Text;
                            using (var UpdAdap = DBFactory.GetDataAdapter(dataProviderType, UpdComm))
                            {
                                // The command builder will take care of the update and insert commands.
                                using (var UpdBld = DBFactory.GetCommandBuilder(dataProviderType, UpdAdap))
                                {
                                    // Bracket quoting lets the generated INSERT and UPDATE
                                    // statements handle column names that contain spaces or
                                    // reserved words.
                                    UpdBld.QuotePrefix = "[";
                                    UpdBld.QuoteSuffix = "]";

                                    // Insert and update commands are generated from the select
                                    // statement. GetUpdateCommand throws if that select returns no
                                    // key column information. No DeleteCommand is assigned, so the
                                    // merge never removes destination rows.
                                    UpdAdap.InsertCommand = UpdBld.GetInsertCommand();
                                    UpdAdap.UpdateCommand = UpdBld.GetUpdateCommand();

                                    var dse2 = new DataSet();
                                    UpdAdap.Fill(dse2, TableName);
                                    // FillSchema after Fill sets dtDest.PrimaryKey. Without it
                                    // PrimaryKey stays empty, Rows.Find is never used, and every
                                    // source row would be appended as a new row.
                                    UpdAdap.FillSchema(dse2, SchemaType.Mapped, TableName); //Needed to acqurire Primary Key columns
                                    var dtDest = dse2.Tables[0];

                                    #endregion
                                    // The key buffer is sized once to the number of key columns
                                    // and refilled for each source row. For example, a single key
                                    // column GUID_KEY gives a one-element array holding that row's
                                    // GUID_KEY value.
                                    object[] key = new object[dtDest.PrimaryKey.Length];
                                    foreach (DataRow srcRow in dtSource.Rows)
                                    {
                                        DataRow destRow = null;

                                        // When the destination has no primary key, destRow stays
                                        // null and each source row is treated as new.
                                        if (dtDest.PrimaryKey.Length != 0)
                                        {
                                            for (int i = 0; i < dtDest.PrimaryKey.Length; i++)
                                            {
                                                // Key values are read from the source using the
                                                // destination key column names, so the source table
                                                // must contain those columns or the indexer throws.
                                                key[i] = srcRow[dtDest.PrimaryKey[i].ColumnName];
                                            }
                                            // Find returns null when no destination row has this
                                            // key, which marks the row as new.
                                            destRow = dtDest.Rows.Find(key);
                                        }

                                        //Add new Guid row, otherwise edit old one.
                                        var newRecord = destRow == null;
                                        if (newRecord)
                                        {
                                            destRow = dtDest.NewRow();
                                        }

                                        //Loop through columns in dest, and map columns from source.
                                        foreach (DataColumn dcDest in dtDest.Columns)
                                        {
                                            // Only columns present in both tables are copied.
                                            // Destination-only columns keep their current values
                                            // on existing rows and their defaults on new rows;
                                            // source-only columns are ignored.
                                            if (dtSource.Columns.Contains(dcDest.ColumnName))
                                                destRow[dcDest] = srcRow[dcDest.ColumnName];
                                        }

                                        // New rows are added only after every column has been set,
                                        // so their key values are filled before the row joins the
                                        // keyed table.
                                        if (newRecord) //add to dest table
                                            dtDest.Rows.Add(destRow);

                                    }
                                    // Update sends an INSERT for each added row and an UPDATE for
                                    // each modified row. Rows that exist only in the destination
                                    // stay as they are.
                                    UpdAdap.Update(dse2, TableName); //Write updates back to dest table
                                }
                            }
                        }
                    }
                }
            }
            finally
            {
                // conn is still null when GetConnection threw, so there is nothing to close.
                if (conn != null)
                {
                    conn.Close();
                    conn.Dispose();
                }
            }
        }

        /// <summary>
        /// Creates or updates the DBVersions row whose GUID_KEY matches GuidUpdate, setting the
        /// column named TableName + "_Version" to NewVersion. When asked, it also merges GuidType
        /// into GUID_TYPE. Any exception is logged and swallowed, so callers get no signal that the
        /// write failed.
        /// </summary>
        private void AddVersionRecordShared(string TableName, String FullDestDBPath, Guid GuidUpdate, Int32 NewVersion, Boolean UpdateGuidType, SQLToAccessFilterType GuidType, DBStruct db, Boolean UseKnownSQLitePassword)
        {
            DataProviderType dataProviderType = DBFactory.GetDataProviderType(FullDestDBPath);
            string connString;
            // UseKnownSQLitePassword chooses between the two-argument connection-string builder
            // with db.Password and the three-argument form with db.PasswordAccessKey.
            if (UseKnownSQLitePassword)
            {
                connString = oAutoloaderLib.BuildSQLToAccessDBConnection(db.DBPath, db.Password);
            }
            else
            {
                connString = oAutoloaderLib.BuildSQLToAccessDBConnection(db.DBPath, db.DBPath, db.PasswordAccessKey);
            }

            // The connection is never opened explicitly. The adapter's Fill and Update open a
            // closed connection themselves and close it again afterwards.
            var conn = DBFactory.GetConnection(dataProviderType, connString);
            try
            {
                // The GUID is formatted by the provider-specific FormatGuid and concatenated into
                // the filter. Only the first returned row is used below.
                var strSQL = "select * from DBVersions where GUID_KEY = " + DBFactory.FormatGuid(dataProviderType, GuidUpdate.ToString());
                using (var SelComm = DBFactory.GetCommand(dataProviderType, strSQL, conn))
                {
                    SelComm.CommandType = CommandType.Text;
                    using (var SelAdap = DBFactory.GetDataAdapter(dataProviderType, SelComm))
                    {
                        // SelBld is never referenced by name, but registering a command builder on
                        // the adapter is what lets Update generate the INSERT or UPDATE for the
                        // changed row. Without it, Update has no command to run.
                        using (var SelBld = DBFactory.GetCommandBuilder(dataProviderType, SelAdap))
                        {
                            var dse = new DataSet();
                            SelAdap.Fill(dse, "DBVersions");

                            DataRow dr;
                            // With no matching row, a new one is built. NewVersion is written as
                            // text here and as an integer in the else branch; the DataColumn
                            // converts either to its own type.
                            if (dse.Tables[0].Rows.Count == 0)
                            {
                                dr = dse.Tables[0].NewRow();
                                dr["GUID_KEY"] = GuidUpdate;
                                // For example, TableName "Components" writes the column
                                // Components_Version.
                                dr[TableName + "_Version"] = NewVersion.ToString();
                                dse.Tables[0].Rows.Add(dr);
                            }
                            else
                            {
                                dr = dse.Tables[0].Rows[0];
                                dr[TableName + "_Version"] = NewVersion;
                            }

                            // GUID_TYPE is touched only when UpdateGuidType is true and the table
                            // actually has that column.
                            if (UpdateGuidType && dse.Tables[0].Columns.Contains("GUID_TYPE"))
                            {
                                // A null GUID_TYPE takes GuidType directly, except that None
                                // leaves it null.
                                if (dr["GUID_TYPE"] == DBNull.Value)
                                {
                                    if (GuidType != SQLToAccessFilterType.None)
                                        dr["GUID_TYPE"] = (Int32)GuidType;
                                }
                                else
                                {
                                    // An existing value is combined with a bitwise OR, so flags
                                    // accumulate and are never cleared. For example, a stored 1
                                    // with a GuidType of 2 gives 3, and repeating the call with 2
                                    // keeps 3.
                                    dr["GUID_TYPE"] = Convert.ToInt32(dr["GUID_TYPE"]) | (Int32)GuidType;
                                }
                            }

                            // Writes the single inserted or modified DBVersions row back through
                            // the builder's commands.
                            SelAdap.Update(dse, "DBVersions");
                        }
                    }
                }
            }
            catch (Exception e)
            {
                oAutoloaderLib.PostMessageToLogFile("Exception occurred while updating table version for " + TableName + " GUID " + GuidUpdate.ToString() + ": " + e.Message, "Autoloader.AddVersionRecord", false);
            }
            finally
            {
                // Close is allowed on a connection that is already closed, which is the usual
                // state here after the adapter calls.
                conn.Close();
                conn.Dispose();
            }
        }

        /// <summary>
        /// Passes UpdateGuidType as true, so FilterType is merged into GUID_TYPE.
        /// </summary>
        private void AddVersionRecordSQLToAccess(string TableName, String FullDestDBPath, Guid GuidUpdate, Int32 NewVersion, SQLToAccessFilterType FilterType, DBStruct db, Boolean UseKnownSQLitePassword)
        {
            AddVersionRecordShared(TableName, FullDestDBPath, GuidUpdate, NewVersion, true, FilterType, db, UseKnownSQLitePassword);
        }

        /// <summary>
        /// Leaves GUID_TYPE alone. Because UseKnownSQLitePassword is passed as false, it always
        /// uses the PasswordAccessKey connection string.
        /// </summary>
        private void AddVersionRecord(string TableName, String FullDestDBPath, Guid GuidUpdate, Int32 NewVersion, DBStruct db)
        {
            AddVersionRecordShared(TableName, FullDestDBPath, GuidUpdate, NewVersion, false, SQLToAccessFilterType.None, db, false);
        }

        /// <summary>
        /// Shows the status, hands the download to GetApplicationFiles with newWay unchanged, and
        /// turns its result or any exception into a boolean. It writes a log line either way and,
        /// on failure, stores m_sAutoloaderErrorMessage.
        /// </summary>
        public bool UpdateApplicationFiles(AutoloaderLib.AutoloaderStatusThreadHelper ThreadHelper, Boolean newWay)
        {
            bool bRet = false;

            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileType, Strings.ApplicationFiles);
            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, Strings.ConnectingToTheServer);

            try
            {
                if (GetApplicationFiles(ThreadHelper, newWay))
                {
                    bRet = true;
                    oAutoloaderLib.PostMessageToLogFile("Successfully updated all application files", "Autoloader.UpdateApplicationFiles", false);
                }
                else
                {
                    bRet = false;
                    oAutoloaderLib.PostMessageToLogFile("Failed to update all application files", "Autoloader.UpdateApplicationFiles", true);
                    // Overwrites any earlier error message, unlike GetReportingDB, which keeps the
                    // first one recorded.
                    m_sAutoloaderErrorMessage = "Failed to update all application files";
                }
            }
            catch (Exception e)
            {
                bRet = false;
                oAutoloaderLib.PostMessageToLogFile("Exception occurred: " + e.ToString(), "Autoloader.UpdateApplicationFiles", true);
                m_sAutoloaderErrorMessage = "Exception occurred: " + e.Message;
            }

            return bRet;
        }

        /// <summary>
        /// DirectoryInfo.Delete() without the recursive flag removes the temp directory only when
        /// it is empty. If files remain, the IOException reaches the caller.
        /// </summary>
        public void DeleteTempDir()
        {
            var DirToBeDeleted = new DirectoryInfo(TempDirectory);

            if (DirToBeDeleted.Exists)
            {
                DirToBeDeleted.Delete();
            }
        }

        /// <summary>
        /// Copies everything under TempDirectory into RootDirectory through
        /// RecurseThroughAllDirectories. A missing temp directory counts as nothing to copy and
        /// returns true; exceptions are logged and give false.
        /// </summary>
        public Boolean CopyFilesToDestination()
        {
            Boolean bRet = true;
            var TempDir = new DirectoryInfo(TempDirectory);

            try
            {
                if (TempDir.Exists)
                {
                    bRet = RecurseThroughAllDirectories(TempDir, RootDirectory);
                }
            }
            catch (Exception e)
            {
                oAutoloaderLib.PostMessageToLogFile("Exception occurred: " + e.Message, "Autoloader.MoveFilesToDestination", true);
                bRet = false;
            }

            return bRet;
        }

        /// <summary>
        /// Download a chunked file list, unzip hte files to the proper destination as it downloads.
        /// </summary>
        /// <param name="ThreadHelper"></param>
        /// <param name="PKFileList"></param>
        /// <param name="BrandVersions"></param>
        /// <param name="UnzipPatchFiles">True if the patch files should be unzipped</param>
        /// <returns></returns>
        public Boolean UnzipPKFiles(ZALDETIA.AutoloaderLib.AutoloaderStatusThreadHelper ThreadHelper, AutoloaderLib.FileStructList PKFileList, AutoloaderLib.BrandVersionList BrandVersions, AutoloaderLib.BrandVersionList MissingBrands, Boolean UnzipPatchFiles, List<Int32> BrandsToSkip, Int32 PKVersionToGet, List<Int32> BrandsProcessedByManualFiles)
        {
            Boolean bRet = true;

            //Disable cancel button because we dont want to cancel in the middle of an unzip operation.
            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDDisableCancelBtn, null);
            // With no brand versions, only the first entry of PKFileList is unzipped, straight
            // into RootDirectory\ConfiguratorPath. PKFileList must then hold at least one entry,
            // and PKVersionToGet and the brand lists are not consulted on this path.
            if (BrandVersions == null || BrandVersions.Count == 0)
            {
                string FileName = PKFileList[0].FileName;

                string FullDownloadDestination = TempDirectory + FileName;
                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileType, "--");
                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, "--");
                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, Strings.UnzippingAllPKFiles + " " + Strings.ThisMayTakeSeveralMinutes);
                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, Strings.Unzipping);
                // bRet is replaced by the UnZip result, so it reflects this single archive.
                bRet = oAutoloaderLib.UnZip(FullDownloadDestination, RootDirectory + "\\" + ConfiguratorPath, ThreadHelper.oTStatus);
                // Progress is advanced once for each archive handled, or skipped, so the
                // percentage tracks archives rather than bytes.
                m_oDownloadInfo.UpdatePercentCompleted();
                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, m_oDownloadInfo.EstTimeLeft);
                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetPercentCompleted, m_oDownloadInfo.PercentCompleted.ToString());
            }
            else
            {
                // The brand list is first narrowed by GetAccessibleBrandVersions. The second
                // argument tells it whether a MissingBrands list was supplied, and the third
                // passes that list's brand IDs.
                var usableBrandVersions = oAutoloaderLib.GetAccessibleBrandVersions(BrandVersions, MissingBrands != null, BrandVersionList.GetBrandIDs(MissingBrands));
                foreach (var bv in usableBrandVersions)
                {
                    //dont download files that have already been downloaded.
                    if (BrandsToSkip != null && BrandsToSkip.Contains(bv.BrandID))
                    {
                        m_oDownloadInfo.UpdatePercentCompleted();
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, m_oDownloadInfo.EstTimeLeft);
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetPercentCompleted, m_oDownloadInfo.PercentCompleted.ToString());
                        continue;
                    }

                    FileStructList fileList = null;

                    // Four lists are possible. Membership in BrandsProcessedByManualFiles picks
                    // manual over regular files, and UnzipPatchFiles picks patch over full files.
                    // For example, a manual brand in a patch run uses PkManualPatchFiles.
                    if (BrandsProcessedByManualFiles != null && BrandsProcessedByManualFiles.Contains(bv.BrandID))
                    {
                        if (UnzipPatchFiles)
                        {
                            fileList = bv.PkManualPatchFiles;
                        }
                        else
                        {
                            fileList = bv.PkManualFiles;
                        }
                    }
                    else
                    {
                        if (UnzipPatchFiles)
                        {
                            fileList = bv.PkPatchFiles;
                        }
                        else
                        {
                            fileList = bv.PkFiles;
                        }
                    }

                    // Brands whose BrandPKVersion differs from PKVersionToGet, or whose chosen
                    // list is null or empty, are passed over without moving progress.
                    if (bv.BrandPKVersion != PKVersionToGet || fileList == null || fileList.Count <= 0)
                        continue;

                    string InstanceSuffix = string.Empty;
                    string strMessage = string.Empty;
                    // Branded archives (BrandID above 0) go into a per-version subfolder, and
                    // BrandID 0 or below unzips straight into ConfiguratorPath. With
                    // BrandVersions.PKVersion 7 in a patch run, the target is
                    // RootDirectory\ConfiguratorPath\pk7.patch. The suffix uses
                    // BrandVersions.PKVersion, not PKVersionToGet.
                    if (bv.BrandID > 0)
                    {
                        InstanceSuffix = "\\pk" + BrandVersions.PKVersion.ToString();

                        if (UnzipPatchFiles)
                        {
                            InstanceSuffix += ".patch";
                            strMessage = string.Format(Strings.UnzippingAllPKPatchBranded, bv.BrandName);
                        }
                        else
                        {
                            strMessage = string.Format(Strings.UnzippingAllPKFilesBranded, bv.BrandName);
                        }
                    }
                    else
                    {
                        if (UnzipPatchFiles)
                        {
                            strMessage = Strings.UnzippingAllPKPatch;
                        }
                        else
                        {
                            strMessage = Strings.UnzippingAllPKFiles;
                        }
                    }

                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileType, "--");
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, "--");
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, strMessage + Strings.ThisMayTakeSeveralMinutes);
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, Strings.Unzipping);
                    // Only the first file name of the chosen list is passed to UnZip, read from
                    // TempDirectory.
                    bRet = oAutoloaderLib.UnZip(TempDirectory + fileList[0].FileName, RootDirectory + "\\" + ConfiguratorPath + InstanceSuffix, ThreadHelper.oTStatus);

                    m_oDownloadInfo.UpdatePercentCompleted();
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, m_oDownloadInfo.EstTimeLeft);
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetPercentCompleted, m_oDownloadInfo.PercentCompleted.ToString());

                    // The first failure ends the loop, so later brands are not unzipped and bRet
                    // stays false.
                    if (!bRet)
                        break;
                }
            }

            // The cleanup below runs whether or not the unzips succeeded. It recursively deletes
            // the pk folder for PKVersionToGet and its .patch, .manual and .patch.manual variants
            // under TempDirectory\ConfiguratorPath. For example, PKVersionToGet 7 removes pk7,
            // pk7.patch, pk7.manual and pk7.patch.manual.
            String sPKDir = TempDirectory + "\\" + ConfiguratorPath + "\\pk" + PKVersionToGet.ToString();

            var dPatch = new DirectoryInfo(sPKDir + ".patch");
            if (dPatch.Exists)
            {
                dPatch.Delete(true);
            }

            dPatch = new DirectoryInfo(sPKDir + ".manual");
            if (dPatch.Exists)
            {
                dPatch.Delete(true);
            }

            dPatch = new DirectoryInfo(sPKDir + ".patch.manual");
            if (dPatch.Exists)
            {
                dPatch.Delete(true);
            }

            dPatch = new DirectoryInfo(sPKDir);
            if (dPatch.Exists)
            {
                dPatch.Delete(true);
            }

            // Only after success, the pk folder named from the PKVersion member, not from
            // PKVersionToGet, is removed from each directory in m_alPreviousTempDirectories.
            if (bRet)
            {
                foreach (String sDir in m_alPreviousTempDirectories)
                {
                    if (Directory.Exists(sDir + "\\" + ConfiguratorPath + "\\pk" + PKVersion.ToString()))
                    {
                        oAutoloaderLib.PostMessageToLogFile("Deleting previous temp PK directory.", "UnzipPKFiles", false);
                        Directory.Delete(sDir + "\\" + ConfiguratorPath + "\\pk" + PKVersion, true);
                    }
                }
            }


            // Re-enables the cancel button that was disabled at the start, so unzipping cannot be
            // cancelled part-way.
            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDEnableCancelBtn, null);
            if (!bRet)
            {
                oAutoloaderLib.PostMessageToLogFile("Failed to unzip PK Files ", "Autoloader.UnzipPKFiles", true);
            }

            return bRet;
        }

        /// <summary>
        /// Unzips the first file of a downloaded list into RootDirectory +
        /// fileList.UnzipDestination. Only on success does it delete the list's files from
        /// TempDirectory; on failure the downloaded files are kept and the failure is logged.
        /// fileList must hold at least one entry.
        /// </summary>
        public Boolean UnzipChunkedFileList(ZALDETIA.AutoloaderLib.AutoloaderStatusThreadHelper ThreadHelper, AutoloaderLib.FileStructList fileList)
        {
            string FileName = fileList[0].FileName;
            string FullDownloadDestination = TempDirectory + FileName;
            string DestinationPath = RootDirectory + fileList.UnzipDestination;
            Boolean bRet = false;

            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileType, fileList.ListName + "...");
            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, Strings.Unzipping + " " + Strings.ThisMayTakeSeveralMinutes);
            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, Strings.Unzipping);
            if (oAutoloaderLib.UnZip(FullDownloadDestination, DestinationPath, ThreadHelper.oTStatus))
            {
                bRet = true;
                m_oDownloadInfo.UpdatePercentCompleted();
                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, m_oDownloadInfo.EstTimeLeft);
                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetPercentCompleted, m_oDownloadInfo.PercentCompleted.ToString());

                //Delete completed files
                var chunkFiles = fileList;
                // Every entry is removed, not just the first one passed to UnZip. Entries whose
                // files no longer exist are skipped.
                foreach (ZALDETIA.AutoloaderLib.FileStruct fl in chunkFiles)
                {
                    var fileToDelete = new FileInfo(TempDirectory + fl.FileName);
                    if (fileToDelete.Exists)
                    {
                        fileToDelete.Delete();
                    }
                }
            }
            else
            {
                bRet = false;
                oAutoloaderLib.PostMessageToLogFile("Failed to unzip " + fileList.ListName + " files " + FileName, "Autoloader.UnzipChunkedFileList", true);
            }

            return bRet;
        }

        /// <summary>
        /// Picks the download method from the trial counter in RootDirectory\AutoloaderStatus.xml.
        /// It returns true while Number is 3 or less and false once it is above 3. A missing or
        /// empty file is recreated with Number 1 and gives true, and any exception is logged and
        /// also gives true.
        /// </summary>
        public Boolean MethodToDownload()
        {
            int NumberOfTrail = 0;
            try
            {

                var SQLRelatedFile = new FileInfo(RootDirectory + "\\AutoloaderStatus.xml");
                Boolean CreateStatusFile = true;
                if (SQLRelatedFile.Exists)
                {
                    // The whole file is read with one Read call into a buffer sized from its
                    // length, then decoded as UTF-8 before parsing.
                    var FileRead = SQLRelatedFile.OpenRead();
                    var Info = new Byte[FileRead.Length];
                    FileRead.Read(Info, 0, (Int32)FileRead.Length);
                    FileRead.Close();
                    FileRead = null;

                    UTF8Encoding UTF8String = new UTF8Encoding();

                    XmlTextReader XmlReader = new XmlTextReader(UTF8String.GetString(Info), XmlNodeType.Document, null);
                    XmlReader.WhitespaceHandling = WhitespaceHandling.None;
                    // With no resolver, the reader does not fetch external entities or DTDs named
                    // in the status file.
                    XmlReader.XmlResolver = null;

                    var XmlFile = new XmlDocument();
                    // An empty status file skips this branch, so the file is rewritten with
                    // Number="1", leaving NumberOfTrail at 0.
                    if (Info.Length != 0)
                    {
                        XmlFile.Load(XmlReader);
                        CreateStatusFile = false;
                        // SelectSingleNode returns null when there is no /AutoloaderStatus/Trial
                        // element. The resulting NullReferenceException lands in the catch, which
                        // returns true.
                        foreach (XmlAttribute NodeAttribut in XmlFile.SelectSingleNode("/AutoloaderStatus/Trial").Attributes)
                        {
                            if (NodeAttribut.Name == "Number")
                            {
                                // A non-numeric Number makes Convert.ToInt32 throw, which also
                                // ends in the catch and returns true.
                                NumberOfTrail = Convert.ToInt32(NodeAttribut.Value);
                            }
                        }
                    }
                    FileRead = null;
                }
                // Builds the document AutoloaderStatus > Trial with Number="1", indented and in
                // UTF-8 without a byte order mark. WriteStartDocument is never called, so no XML
                // declaration is written.
                if (CreateStatusFile)
                {
                    var StatusStream = new MemoryStream();
                    var StatusWriter = new XmlTextWriter(StatusStream, new UTF8Encoding(false)) { Formatting = Formatting.Indented };
                    StatusWriter.WriteStartElement("AutoloaderStatus");
                    StatusWriter.WriteStartElement("Trial");
                    StatusWriter.WriteAttributeString("Number", "1");
                    StatusWriter.WriteEndElement();
                    StatusWriter.WriteEndElement();
                    StatusWriter.Flush();
                    StatusStream.Seek(0, SeekOrigin.Begin);
                    var StatusBytes = new Byte[StatusStream.Length];
                    StatusStream.Read(StatusBytes, 0, (Int32)StatusStream.Length);
                    string StatusText = Encoding.UTF8.GetString(StatusBytes);
                    StatusStream.Close();
                    // CreateText overwrites an existing empty file as well as creating a missing
                    // one.
                    var StatusFileWriter = SQLRelatedFile.CreateText();
                    StatusFileWriter.Write(StatusText);
                    StatusFileWriter.Close();
                    StatusStream = null;
                }
                SQLRelatedFile = null;
                // Number 3 gives true and Number 4 gives false. Only UpdateNumberOfTrial raises
                // the counter, so a freshly created file (Number 1) needs three increments to
                // reach 4.
                if (NumberOfTrail > 3)
                {
                    return false;
                }
                else
                    return true;

            }
            catch (Exception e)
            {
                oAutoloaderLib.PostMessageToLogFile("Failed to get method to download. Using NEW method by default. " + e.Message + " - " + e.StackTrace, "Autoloader.MethodToDownload", false);
                NumberOfTrail = 0;
                return true;
            }
        }
        /// <summary>
        /// Raises the Number attribute of /AutoloaderStatus/Trial by one and saves the document
        /// back to the same path; for example, Number 2 becomes 3. If the file does not exist
        /// nothing is written, so the count only starts once MethodToDownload has created it. Parse
        /// errors, an empty file or a missing Trial element are logged and leave the file
        /// unchanged.
        /// </summary>
        public void UpdateNumberOfTrial()
        {
            int NumberOfTrail = 0;
            try
            {

                var SQLRelatedFile = new FileInfo(RootDirectory + "\\AutoloaderStatus.xml");
                if (SQLRelatedFile.Exists)
                {
                    var FileRead = SQLRelatedFile.OpenRead();
                    var Info = new Byte[FileRead.Length];
                    FileRead.Read(Info, 0, (Int32)FileRead.Length);
                    FileRead.Close();
                    FileRead = null;

                    UTF8Encoding UTF8String = new UTF8Encoding();

                    XmlTextReader XmlReader = new XmlTextReader(UTF8String.GetString(Info), XmlNodeType.Document, null);
                    XmlReader.WhitespaceHandling = WhitespaceHandling.None;
                    XmlReader.XmlResolver = null;

                    var XmlFile = new XmlDocument();
                    XmlFile.Load(XmlReader);
                    foreach (XmlAttribute NodeAttribut in XmlFile.SelectSingleNode("/AutoloaderStatus/Trial").Attributes)
                    {
                        if (NodeAttribut.Name == "Number")
                        {
                            NumberOfTrail = Convert.ToInt32(NodeAttribut.Value);
                            // The pre-increment stores the raised value back into the attribute
                            // and in NumberOfTrail.
                            NodeAttribut.Value = (++NumberOfTrail).ToString();
                        }
                    }
                    // Save replaces the whole file with the in-memory document, including the
                    // raised counter.
                    XmlFile.Save(RootDirectory + "\\AutoloaderStatus.xml");
                    SQLRelatedFile = null;
                    FileRead = null;
                }
            }
            catch (Exception e)
            {
                oAutoloaderLib.PostMessageToLogFile("Failed to update number of trials. " + e.Message + " - " + e.StackTrace, "Autoloader.UpdateNumberOfTrial", false);
            }
        }


        /// <summary>
        /// Downloads the reporting database through GetDatabaseMdb, passing the name \Reporting.mdb
        /// and the version as text. The download source is returned in source and written into both
        /// log lines. On success it stamps file times, updates the manifest node and users' last
        /// update date, and advances the total progress bar; on failure it logs and records an
        /// error message.
        /// </summary>
        public Boolean GetReportingDB(ZALDETIA.AutoloaderLib.AutoloaderStatusThreadHelper ThreadHelper, Boolean newWay, Int32 version, DateTime ReportingDBReleaseDate)
        {
            Boolean bRet = false;

            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileType, Strings.Database);
            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, Strings.ConnectingToTheServer);
            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, Strings.ReportingLocalDatabase);
            DownloadSources source = DownloadSources.None;
            bRet = GetDatabaseMdb(ThreadHelper, newWay, "\\Reporting.mdb", version.ToString(), true, string.Empty, RunningFromService, out source);

            if (bRet)
            {
                // Time stamps are set only outside the service and only when a release date is
                // given, with DateTime.MinValue meaning none. The stamped file is Reporting.db3 in
                // RootDirectory, and the step is skipped if that file is absent.
                if (!RunningFromService && ReportingDBReleaseDate != DateTime.MinValue)
                {
                    var info = new FileInfo(RootDirectory + "\\Reporting.db3");
                    if (info.Exists)
                    {
                        try
                        {
                            // A failure to set the times is logged without an error flag, and the
                            // download still counts as a success.
                            info.CreationTime = ReportingDBReleaseDate;
                            info.LastWriteTime = ReportingDBReleaseDate;
                        }
                        catch (Exception e)
                        {
                            oAutoloaderLib.PostMessageToLogFile("Failed to apply reporting database time stamp: " + e.ToString(), "Autoloader.GetReportingDB", false);
                        }
                    }
                }

                UpdateManifestNode(AutoloaderLib.Shared.NodeTypes.ReportingDB);
                oAutoloaderLib.UpdateLastUpdateDateForUsers();
                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
                oAutoloaderLib.PostMessageToLogFile("Bring down report DB Successful.[Download Source: " + source + "]", "Autoloader.GetReportingDB", false);
            }
            else
            {
                string strMessage = "Failed to bring down the reporting database [Download Source: " + source + "]";
                oAutoloaderLib.PostMessageToLogFile(strMessage, "Autoloader.GetReportingDB", true);
                // The ?? keeps an earlier error message, so this one is stored only when none was
                // recorded before.
                m_sAutoloaderErrorMessage = m_sAutoloaderErrorMessage ?? strMessage;
            }

            return bRet;
        }

        #region Public Properties

        public Boolean IsUpdateConfigurator
        {
            get
            {
                return bUpdateConfigurator;
            }
            set
            {
                bUpdateConfigurator = value;
            }
        }

        /// <summary>
        /// Auto-property with its own hidden backing field, unlike the neighbouring properties that
        /// wrap named fields.
        /// </summary>
        public Boolean IsUpdateCenterpointDB { get; set; }

        public Boolean IsUpdatePK
        {
            get
            {
                return bUpdatePK;
            }
            set
            {
                bUpdatePK = value;
            }
        }

        public Boolean IsUpdateDBIntegration
        {
            get
            {
                return bUpdateDBIntegration;
            }
            set
            {
                bUpdateDBIntegration = value;
            }
        }

        public Boolean IsUpdateBrandedDatabases
        {
            get
            {
                return bUpdateBrandedDatabases;
            }
            set
            {
                bUpdateBrandedDatabases = value;
            }
        }

        public Boolean IsUpdateSqlToAccessDatabases
        {
            get
            {
                return bUpdateSqlToAccessDatabases;
            }
            set
            {
                bUpdateSqlToAccessDatabases = value;
            }
        }

        public Boolean IsUpdateRepotingDB
        {
            get
            {
                return bUpdateReportingDB;
            }
            set
            {
                bUpdateReportingDB = value;
            }
        }

        public Boolean IsConvertCenterpointDB
        {
            get
            {
                return m_bConvertCenterpointDB;
            }
            set
            {
                m_bConvertCenterpointDB = value;
            }
        }

        /// <summary>
        /// True when alFiles holds at least one entry.
        /// </summary>
        public Boolean IsAppFiles
        {
            get
            {
                if (alFiles.Count > 0)
                {
                    return true;
                }
                else
                {
                    return false;
                }

            }
        }

        /// <summary>
        /// Setting it also pushes the value into oAutoloaderLib and sets SkipManifestCacheCheck to
        /// the opposite. Running as a service (true) turns the manifest cache check on, while
        /// running interactively (false) skips it.
        /// </summary>
        public bool RunningFromService
        {
            get
            {
                return m_bRunningFromService;
            }
            set
            {
                m_bRunningFromService = value;
                oAutoloaderLib.RunningFromService = value;
                oAutoloaderLib.SkipManifestCacheCheck = !value;
            }
        }


        public Boolean SkipAutoloaderUpdates { get; set; }

        #endregion

        #region Public Methods

        /// <summary>
        /// Writes MDBFileList.txt in the install directory, listing every local database file found
        /// below it, then stores the active PK vendors in the local database. The two steps fail
        /// independently: an error in the first is logged and the vendor step still runs. The
        /// method returns false if either step threw.
        /// </summary>
        private bool PerformHandoffToTerminalServicesStartupLogic()
        {
            string strInstallDir = RootDirectory;
            // Falls back to the folder of the assembly defining Autoloader when RootDirectory is
            // null, empty or does not exist.
            if (strInstallDir == null || strInstallDir.Length == 0 || !Directory.Exists(strInstallDir))
            {
                strInstallDir = typeof(Autoloader).Assembly.Location;
                strInstallDir = System.IO.Path.GetDirectoryName(strInstallDir);
            }

            bool bRet = true;

            try
            {
                //List of all local databases.
                List<string> files = new List<string>();
                DirectoryInfo dInfo = new DirectoryInfo(strInstallDir);
                // Paths are collected relative to strInstallDir, which is passed as the prefix to
                // strip.
                FindLocalDatabaseFilesInDirectory(dInfo, ref files, strInstallDir);

                //Save to file.
                FileInfo fCacheFile = new FileInfo(strInstallDir + "\\MDBFileList.txt");
                if (fCacheFile.Exists)
                {
                    // Resetting the attributes to Normal clears a read-only flag, which would
                    // otherwise make Delete throw.
                    fCacheFile.Attributes = System.IO.FileAttributes.Normal;
                    fCacheFile.Delete();
                }

                StreamWriter stw = null;
                try
                {
                    stw = fCacheFile.CreateText();
                    // The first line is the current local time in invariant-culture format, so a
                    // reader can parse it whatever the machine's locale; one relative path per
                    // line follows.
                    stw.WriteLine(DateTime.Now.ToString(CultureInfo.InvariantCulture)); //Date
                    foreach (string s in files)
                    {
                        stw.WriteLine(s);
                    }
                }
                finally
                {
                    // The writer is flushed and closed even when a write throws, and the exception
                    // still reaches the outer catch.
                    if (stw != null)
                    {
                        stw.Flush();
                        stw.Close();
                        stw.Dispose();
                    }
                }
            }
            catch (Exception ex)
            {
                bRet = false;
                oAutoloaderLib.PostMessageToLogFile("Exception Occurred: " + ex.Message, "Autoloader.PerformHandoffToTerminalServicesStartupLogic", true);
            }



            //Insert PK Vendors into local as well.
            if (oAutoloaderLib.AllPKVendorInformation != null)
            {
                // Only entries whose web-service info is marked IsActive are passed to
                // AddPKVendors. They are written over a connection built from oAutoloaderLib's
                // provider type and connection string and disposed by the using block.
                try
                {
                    var list = new AutoloaderLib.Shared.PKVendorList();
                    foreach (var item in oAutoloaderLib.AllPKVendorInformation)
                    {
                        if (item.PKVendorInfoFromWebServices.IsActive)
                            list.Add(item.PKVendorInfoFromWebServices);
                    }

                    using (var conn = DBFactory.GetConnection(oAutoloaderLib.DataProviderType, oAutoloaderLib.Connection_String))
                    {
                        conn.Open();
                        LocalCPDatabaseShared.AddPKVendors(list, conn);
                    }

                }
                catch (Exception ex)
                {
                    bRet = false;
                    oAutoloaderLib.PostMessageToLogFile("Exception Occurred: " + ex.Message, "Autoloader.PerformHandoffToTerminalServicesStartupLogic", true);
                }

            }


            return bRet;
        }

        /// <summary>
        /// Recursively collects database-type files below Dir into Files, removing
        /// StartingDirectory from each full path.
        /// </summary>
        private void FindLocalDatabaseFilesInDirectory(DirectoryInfo Dir, ref List<string> Files, string StartingDirectory)
        {

            //Make sure that the user has access to the directory.
            if (Dir == null || !Dir.Exists || (Dir.Attributes & FileAttributes.ReparsePoint) == FileAttributes.ReparsePoint)
                return;

            // Null or missing directories and reparse points such as junctions and symbolic links
            // are rejected above, so the recursion does not follow links that could loop back. A
            // null list is replaced here, and ref hands the new list back to the caller.
            if (Files == null)
                Files = new List<string>();

            foreach (FileInfo fi in Dir.GetFiles())
            {
                // Extensions and names are compared after ToUpper, so .mdb and .Mdb both match.
                // Matched are .MDB, .SDF and .DB3 files plus files named PKINFO.DAT or
                // REPORTING.DAT.
                if (fi.Extension.ToUpper() == ".MDB")
                {
                    // Replace strips the starting directory from the path. With C:\App as the
                    // start, C:\App\Data\x.mdb is stored as \Data\x.mdb, keeping the leading
                    // backslash.
                    Files.Add(fi.FullName.Replace(StartingDirectory, ""));
                }
                else if (fi.Extension.ToUpper() == ".SDF")
                {
                    Files.Add(fi.FullName.Replace(StartingDirectory, ""));
                }
                else if (fi.Extension.ToUpper() == ".DB3")
                {
                    Files.Add(fi.FullName.Replace(StartingDirectory, ""));
                }
                else if (fi.Name.ToUpper() == "PKINFO.DAT")
                {
                    Files.Add(fi.FullName.Replace(StartingDirectory, ""));
                }
                else if (fi.Name.ToUpper() == "REPORTING.DAT")
                {
                    Files.Add(fi.FullName.Replace(StartingDirectory, ""));
                }
            }

            //Check Subdirs.
            foreach (var subdir in Dir.GetDirectories())
            {
                // Subdirectories are walked depth-first after the current directory's files, so a
                // parent's files are listed before those of its children.
                FindLocalDatabaseFilesInDirectory(subdir, ref Files, StartingDirectory);
            }
        }

        #endregion
    }
}
