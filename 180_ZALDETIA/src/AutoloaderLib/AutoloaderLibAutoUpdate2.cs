/*
 * Keeps the client's local product knowledge (PK) version tables in step with the update server,
 * and runs the client-side installs of extra applications and .NET Framework versions. The
 * database helpers each open their own connection through DBFactory, using m_eDataProviderType and
 * Connection_String. They read or delete rows in versions and in the tables keyed by PK version
 * and configurator type: PKDLLList, BrandVersions and PKDependencies. The install flows go through
 * the data access module: they download a zipped installer into the temp folder, unzip it there,
 * then run it and wait for it to exit. A per-user registry value records each application the user
 * declined for good. The PK lookups call the server and hand the returned XML to ParseVersionsXML,
 * which fills the caller's ref parameters. Pending PK removals come from PKToDelete*.del marker
 * files, and .don companion files record the ones already done.
 */
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Diagnostics;
using System.DirectoryServices;
using System.Drawing;
using System.IO;
using System.Security.Principal;
using System.Windows.Forms;
using System.Xml;
using System.Xml.XPath;

using Microsoft.Win32;

using Xceed.Compression;
using Xceed.Zip;

using ZALDETIA.Autoloader;
using ZALDETIA.Autoloader.AutoloaderService;
using ZALDETIA.Autoloader.Shared;

using ZALDETIA.DataConversion;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        /// <summary>
        /// Remove the specified product knowledge version from the local database
        /// </summary>
        private void DeleteVersionEntry(System.Guid configuratorID, Int32 pkVersion)
        {
            // Each statement below runs on its own over this one connection. If a later DELETE
            // throws, the earlier ones stay applied, and the exception reaches the caller after
            // the using block disposes the connection.
            using (DbConnection conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
            {
                conn.Open();

                // The -1 is kept when the configurator has no row in Configurators. In that case
                // the versions row is still deleted, but the three type-keyed deletes match only
                // rows stored with type -1, so this version's DLL, brand and dependency rows
                // remain until CleanupPKDLLList removes them.
                int configuratorType = -1;
                string sql = "SELECT ConfiguratorType FROM Configurators WHERE ConfiguratorID = @ConfiguratorID";
                using (DbCommand cmd = DBFactory.GetCommand(m_eDataProviderType, sql, conn))
                {
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eDataProviderType, "@ConfiguratorID", configuratorID));

                    // Only the first row is read, so if ConfiguratorID were repeated in
                    // Configurators, the first row the provider returns decides the type.
                    DbDataReader rd = cmd.ExecuteReader();

                    if (rd.Read())
                    {
                        configuratorType = rd.GetInt32(0);
                    }

                    // The reader must be closed before the next command runs on the same
                    // connection, because many providers allow only one open reader per
                    // connection.
                    rd.Close();
                }

                // The versions table is keyed by configurator ID, while the tables below are keyed
                // by configurator type, which is why the type lookup has to come first.
                sql = "DELETE FROM versions where configuratorID = @ConfiguratorID AND pkversion = @PKVersion";
                using (DbCommand cmd = DBFactory.GetCommand(m_eDataProviderType, sql, conn))
                {
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eDataProviderType, "@ConfiguratorID", configuratorID));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eDataProviderType, "@PKVersion", pkVersion));

                    cmd.ExecuteNonQuery();
                }

                // These rows are matched by type and version only. If two configurators of the
                // same type both hold this PK version number, deleting one of them removes the
                // shared rows for both.
                sql = "DELETE FROM PKDLLList WHERE PKVersion = @PKVersion AND ConfiguratorType = @ConfiguratorType";
                using (DbCommand cmd = DBFactory.GetCommand(m_eDataProviderType, sql, conn))
                {
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eDataProviderType, "@PKVersion", pkVersion));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eDataProviderType, "@ConfiguratorType", configuratorType));

                    cmd.ExecuteNonQuery();
                }

                sql = "DELETE FROM BrandVersions WHERE PKVersion = @PKVersion AND ConfiguratorType = @ConfiguratorType";
                using (DbCommand cmd = DBFactory.GetCommand(m_eDataProviderType, sql, conn))
                {
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eDataProviderType, "@PKVersion", pkVersion));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eDataProviderType, "@ConfiguratorType", configuratorType));

                    cmd.ExecuteNonQuery();
                }

                sql = "DELETE FROM PKDependencies WHERE PKVersion = @PKVersion AND ConfiguratorType = @ConfiguratorType";
                using (DbCommand cmd = DBFactory.GetCommand(m_eDataProviderType, sql, conn))
                {
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eDataProviderType, "@PKVersion", pkVersion));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eDataProviderType, "@ConfiguratorType", configuratorType));

                    cmd.ExecuteNonQuery();
                }

                conn.Close();
            }
        }

        /// <summary>
        /// Take a look at all of the version information
        /// on the client and remove the dll information for
        /// any versions that have been deleted
        ///
        /// Effectively a maintenance task
        /// </summary>
        public void CleanupPKDLLList()
        {
            // Removes dependent rows whose PKVersion no longer appears in any versions row. The
            // subquery ignores configurator and type, so a version number still held by any
            // configurator keeps its rows for every type. For example, version 12 deleted for one
            // configurator but kept by another leaves all rows for 12 in place.
            using (DbConnection conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
            {
                conn.Open();

                string sql = "DELETE FROM PKDLLList WHERE PKVersion NOT IN (SELECT pkversion FROM versions)";
                using (DbCommand cmd = DBFactory.GetCommand(m_eDataProviderType, sql, conn))
                {
                    cmd.ExecuteNonQuery();
                }

                sql = "DELETE FROM BrandVersions WHERE PKVersion NOT IN (SELECT pkversion FROM versions)";
                using (DbCommand cmd = DBFactory.GetCommand(m_eDataProviderType, sql, conn))
                {
                    cmd.ExecuteNonQuery();
                }

                sql = "DELETE FROM PKDependencies WHERE PKVersion NOT IN (SELECT pkversion FROM versions)";
                using (DbCommand cmd = DBFactory.GetCommand(m_eDataProviderType, sql, conn))
                {
                    cmd.ExecuteNonQuery();
                }

                conn.Close();
            }
        }

        /// <summary>
        /// Check if the pk version specified exists on the client database
        /// </summary>
        /// <param name="configuratorID">the configurator id of interest</param>
        /// <param name="pkVersion">the pk version that you would like to know exists or not</param>
        /// <returns>True if it is found, false otherwise</returns>
        public bool PKVersionExists(System.Guid configuratorID, Int32 pkVersion)
        {
            // Returns true as soon as one row matches the configurator and version pair. Database
            // exceptions are not caught here: they reach the caller after the finally block runs.
            bool bResult = false;

            DbDataReader rd = null;
            DbConnection dbConn = null;
            try
            {
                // The GUID literal has a different form for each provider, so
                // DBFactory.GetGuidSyntax renders it. The version is inlined as its plain integer
                // text, for example "and pkversion = 42".
                string sql = "SELECT 1 from versions where configuratorID = " + DBFactory.GetGuidSyntax(m_eDataProviderType, configuratorID) + " and pkversion = " + pkVersion.ToString();

                dbConn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                dbConn.Open();

                DbCommand cmd = DBFactory.GetCommand(m_eDataProviderType, sql, dbConn);
                rd = cmd.ExecuteReader();
                if (rd.Read())
                {
                    bResult = true;
                }
            }
            finally
            {
                if (rd != null)
                {
                    rd.Dispose();
                }

                dbConn.Close();
            }

            return bResult;
        }

        /// <summary>
        /// Saves the actual working path which contains an environment variable for the product knowledge.
        /// </summary>
        /// <param name="configuratorID"></param>
        /// <param name="pkVersion"></param>
        /// <returns></returns>
        public string GetWorkingPath(System.Guid configuratorID, Int32 pkVersion)
        {
            // Null comes back both when no versions row matches and when the WorkingPath column is
            // NULL, so a caller cannot tell these two cases apart.
            string sReturn = null;

            DbDataReader rd = null;
            DbConnection dbConn = null;
            try
            {
                string sql = "SELECT WorkingPath from versions where configuratorID = " + DBFactory.GetGuidSyntax(m_eDataProviderType, configuratorID) + " and pkversion = " + pkVersion.ToString();

                dbConn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                dbConn.Open();

                DbCommand cmd = DBFactory.GetCommand(m_eDataProviderType, sql, dbConn);
                rd = cmd.ExecuteReader();
                if (rd.Read())
                {
                    if (!rd.IsDBNull(0))
                    {
                        // The value is returned as stored. Any environment variable inside the
                        // path is not expanded here.
                        sReturn = rd.GetString(0) as string;
                    }
                }
            }
            finally
            {
                if (rd != null)
                {
                    rd.Dispose();
                }

                dbConn.Close();
            }

            return sReturn;
        }

        /// <summary>
        /// Removes the contents of one list from the other
        /// </summary>
        /// <param name="source">The original listing</param>
        /// <param name="remove">The list of stuff to remove</param>
        /// <returns>The new list</returns>
        private List<Int32> RemoveItems(List<Int32> source, List<Int32> remove)
        {
            // Changes source in place and returns that same list object. List.Remove drops only
            // the first match, so each entry in remove takes out one occurrence. For example,
            // source {1,2,2,3} with remove {2} gives {1,2,3}, and a value not in source is
            // ignored.
            foreach (Int32 i in remove)
            {
                source.Remove(i);
            }

            return source;
        }

        /// <summary>
        /// Gets the incremental pk type for one version
        /// </summary>
        /// <param name="configuratorID">Configurator ID</param>
        /// <param name="PKVersion">PK Version</param>
        /// <returns>The type of process</returns>
        public int GetIncrementalPKType(System.Guid configuratorID, Int32 PKVersion)
        {
            // A missing row, a NULL column and a stored 0 all yield 0, so callers see these three
            // cases as the same.
            int nResult = 0;

            DbDataReader rd = null;
            DbConnection dbConn = null;
            try
            {
                string sql = "SELECT IncrementalPKType from versions where configuratorID = " + DBFactory.GetGuidSyntax(m_eDataProviderType, configuratorID) + " and pkversion = " + PKVersion.ToString();

                dbConn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                dbConn.Open();

                DbCommand cmd = DBFactory.GetCommand(m_eDataProviderType, sql, dbConn);
                rd = cmd.ExecuteReader();
                if (rd.Read())
                {
                    if (!rd.IsDBNull(0))
                    {
                        nResult = rd.GetInt32(0);
                    }
                }
            }
            finally
            {
                if (rd != null)
                {
                    rd.Dispose();
                }

                dbConn.Close();
            }

            return nResult;
        }

        /// <summary>
        /// Sets all last accessed dates to today if they are null
        /// </summary>
        public void SetAllPKLastAccessedDates()
        {
            // Only rows whose lastaccessed is NULL are set to today, and dates already recorded
            // are left as they are.
            string strSQL;

            DbConnection dbConn;
            DbCommand command;

            dbConn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
            dbConn.Open();

            // The date is first formatted as MM/dd/yyyy with the invariant culture, so its text
            // does not depend on the machine's regional settings. GetDateSyntax then wraps it as a
            // date literal for the active provider.
            strSQL = "update versions set lastaccessed = " + DBFactory.GetDateSyntax(m_eDataProviderType, DateTime.Today.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)) + " where lastaccessed IS NULL";
            command = DBFactory.GetCommand(m_eDataProviderType, strSQL, dbConn);
            command.ExecuteNonQuery(); 

            dbConn.Close();
        }

        /// <summary>
        /// Get the list of pk versions that depend on the supplied pk version
        /// </summary>
        /// <param name="ConfiguratorType">Configurator Type of the pk version</param>
        /// <param name="PKVersion">PK Version</param>
        /// <param name="excludeCurrentVersion">Whether to exclude the current version or not</param>
        /// <returns>The list of PK versions</returns>
        public List<Int32> GetPKThatDependsOnThisPK(int ConfiguratorType, Int32 PKVersion, bool excludeCurrentVersion)
        {
            // This is a reverse lookup. It finds rows whose PKDependency equals the given version
            // and returns their PKVersion values, with duplicates removed and in the order the
            // reader returns them. For example, rows (7,5), (8,5), (5,5) and (7,5) queried for
            // version 5 with excludeCurrentVersion true give {7,8}.
            List<Int32> resultList = new List<Int32>();

            DbDataReader rd = null;
            DbConnection dbConn = null;
            try
            {
                string sql = "SELECT PKVersion FROM PKDependencies WHERE ConfiguratorType = " + ConfiguratorType.ToString() + " AND PKDependency = " + PKVersion.ToString();

                dbConn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                dbConn.Open();

                DbCommand cmd = DBFactory.GetCommand(m_eDataProviderType, sql, dbConn);
                rd = cmd.ExecuteReader();
                while (rd.Read())
                {
                    int iResult = Convert.ToInt32(rd["PKVersion"]);
                    // A row in which a version depends on itself is kept only when
                    // excludeCurrentVersion is false. The Contains check below removes duplicates
                    // with a linear scan for each row.
                    if (!excludeCurrentVersion || iResult != PKVersion)
                    {
                        if (!resultList.Contains(iResult))
                        {
                            resultList.Add(iResult);
                        }
                    }
                }
            }
            finally
            {
                if (rd != null)
                {
                    rd.Dispose();
                }

                dbConn.Close();
            }

            return resultList;
        }

        /// <summary>
        /// Get the list of pk versions that the supplied pk version depends on
        /// </summary>
        /// <param name="ConfiguratorType">Configurator Type of the pk version</param>
        /// <param name="PKVersion">PK Version</param>
        /// <param name="excludeCurrentVersion">Whether to exclude the current version or not</param>
        /// <returns>The list of PK versions</returns>
        public List<Int32> GetPKDependencies(int ConfiguratorType, Int32 PKVersion, bool excludeCurrentVersion)
        {
            // This is the forward direction of GetPKThatDependsOnThisPK: it returns the versions
            // that the given version depends on. Self-rows and duplicates are filtered the same
            // way.
            List<Int32> resultList = new List<Int32>();

            DbDataReader rd = null;
            DbConnection dbConn = null;
            try
            {
                // The configurator type and version are inlined as integer text, and the filter is
                // on PKVersion, not PKDependency.
                string sql = "SELECT PKDependency FROM PKDependencies WHERE ConfiguratorType = " + ConfiguratorType.ToString() + " AND PKVersion = " + PKVersion.ToString();

                dbConn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                dbConn.Open();

                DbCommand cmd = DBFactory.GetCommand(m_eDataProviderType, sql, dbConn);
                rd = cmd.ExecuteReader();
                while (rd.Read())
                {
                    int iResult = Convert.ToInt32(rd["PKDependency"]);
                    if (!excludeCurrentVersion || iResult != PKVersion)
                    {
                        if (!resultList.Contains(iResult))
                        {
                            resultList.Add(iResult);
                        }
                    }
                }
            }
            finally
            {
                if (rd != null)
                {
                    rd.Dispose();
                }

                dbConn.Close();
            }

            return resultList;
        }

        /// <summary>
        /// Returns whether the automated PK management is enabled
        /// </summary>
        /// <param name="daysToKeepPK">Days to keep the PK before removing it</param>
        /// <returns>True if it is, false otherwise</returns>
        public bool AutoPKManagementEnabled(string rootDirectory, out int daysToKeepPK, bool runningOnTerminalServerMachine)
        {
            // The result is decided in two stages: first the Properties.xml preferences under
            // rootDirectory, then the terminal server override, which can replace both the flag
            // and the day count.
            bool bResult = false;
            daysToKeepPK = 0;

            try
            {
                // With no Properties.xml, the first stage leaves the result false and the day
                // count at 0.
                if (File.Exists(rootDirectory + "\\Properties.xml"))
                {
                    XmlDocument xmlDoc = new XmlDocument();

                    xmlDoc.Load(rootDirectory + "\\Properties.xml");

                    // If either element is missing, SelectSingleNode returns null and reading
                    // InnerText throws. The catch below logs this, and the first stage's result
                    // stays false.
                    XmlNode xNode = xmlDoc.SelectSingleNode("AppPreferences").SelectSingleNode("AutomatedPKManagementEnabled");
                    
                    // Boolean.Parse accepts only "true" or "false", in any letter case and with
                    // surrounding whitespace. Any other text throws, and the catch logs it.
                    if (Boolean.Parse(xNode.InnerText))
                    {
                        xNode = xmlDoc.SelectSingleNode("AppPreferences").SelectSingleNode("DaysToKeepPK");
                        // A day count that cannot be parsed becomes 0, so the feature counts as
                        // disabled even though the flag is true. A day count of 0 or below has the
                        // same effect.
                        Int32.TryParse(xNode.InnerText, out daysToKeepPK);

                        if (daysToKeepPK > 0)
                        {
                            bResult = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                PostMessageToLogFile("Error reading properties.xml " + ex.Message + " " + ex.Source, "AutoloaderLib.AutoPKManagementEnabled");
            }

            try
            {
                // This stage runs even if the first one threw. On a terminal server with the
                // override enabled and a positive day count, its day count wins. For example,
                // Properties.xml set to 30 days with an override of 7 returns true with 7. An
                // override of 0 or less keeps the first stage's result.
                if (runningOnTerminalServerMachine && m_bEnablePKManagementOnTerminalServers)
                {
                    if (m_iDaysToKeepPKThatIsNotBeingUsedOnTerminalServers > 0)
                    {
                        daysToKeepPK = m_iDaysToKeepPKThatIsNotBeingUsedOnTerminalServers;
                        bResult = true;
                    }
                }
            }
            catch (Exception ex)
            {
                PostMessageToLogFile("Error setting daysToKeepP{K by DaysToKeepPKThatIsNotBeingUsedOnTerminalServers " + ex.Message + " " + ex.Source, "AutoloaderLib.AutoPKManagementEnabled");
            }

            return bResult;
        }

        #region Dot Net Version/Update Processing

        /// <summary>
        /// Download the list of required dot net versions
        /// </summary>
        /// <param name="VersionData">The information</param>
        /// <returns>True if successful, false otherwise</returns>
        public bool GetRequiredDotNetVersions(out DotNetVersionDataList VersionData)
        {
            // The data access module is created on first use. Whatever the server returns,
            // VersionData is a new empty list before the call, so it is never null on return.
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            VersionData = new DotNetVersionDataList();
                
            string Serialization;

            AutoloaderReturnCode rc = m_oDataAccessModule.GetRequiredDotNetVersions(UpdateServer, SessionID, out Serialization);

            if (rc == AutoloaderReturnCode.Success)
            {                
                VersionData.LoadSerialization(Serialization);

                return true;
            }

            oLogUtil.PostMessage("Failed to get the required dot net version information from server " + UpdateServer, "AutoloaderLib.GetRequiredDotNetVersions");

            return false;
        }
        #endregion

        #region Application Processing

        /// <summary>
        /// Check the server to see if any applications are required to install
        /// </summary>
        /// <returns>True if need to ask the user if they would like to install, false otherwise</returns>
        public bool CheckApplicationInstalls(ref ApplicationInstalls Installs)
        {
            // Installs is replaced only when the server succeeds with a non-empty serialization;
            // otherwise the caller's object stays as it was. What remains is only the entries that
            // pass the admin check, are not installed and were not declined. The method returns
            // true if at least one such entry was found.
            bool bResult = false;

            PostMessageToLogFile("Start - Downloading list of applications to install from server", "CheckInstalledApplications");

            string Serialization;

            // new Guid throws a FormatException if User_ID is not in a GUID format, and this
            // method does not catch it.
            AutoloaderReturnCode rc = DataAccessModule.DownloadListOfApplicationInstalls(UpdateServer, SessionID, new Guid(User_ID), out Serialization);

            if (rc == AutoloaderReturnCode.Success)
            {
                PostMessageToLogFile("End - Downloading list of applications to install from server", "CheckInstalledApplications");

                if (!String.IsNullOrEmpty(Serialization))
                {
                    Installs = new ApplicationInstalls();
                    Installs.LoadSerialization(Serialization);
                    
                    // The loop walks backwards so that RemoveAt(i) only shifts entries already
                    // checked. For example, with three entries where entries 2 and 0 fail, index 2
                    // is removed first, then index 0, and entry 1 is still visited.
                    for (int i = Installs.Count - 1; i >= 0; i--)
                    {
                        //check each application to see if it is installed
                        ApplicationInstall ai = Installs[i];

                        PostMessageToLogFile("Checking application " + ai.FileName, "CheckInstalledApplications");

                        if (AdminCheck(ai.RequireAdmin))
                        {
                            if (!ApplicationInstalled(ai) && !DoNotAskToInstallApplication(ai))
                            {
                                PostMessageToLogFile(ai.FileName + " can be installed", "CheckInstalledApplications");
                                bResult = true;
                            }
                            else
                            {
                                Installs.RemoveAt(i);
                            }
                        }
                        else
                        {
                            Installs.RemoveAt(i);
                        }
                    }
                }
            }
            else
            {
                PostMessageToLogFile("Failed to download list of applications from server, rc=" + rc.ToString(), "CheckInstalledApplications");
            }

            return bResult;
        }

        /// <summary>
        /// Install any requested applications
        /// </summary>
        public bool UpdateApplicationInstalls(AutoloaderStatusThreadHelper ThreadHelper, ApplicationInstalls Installs)
        {
            // Every entry is checked again with the same three tests CheckApplicationInstalls uses
            // before any dialog appears. The method returns false only when the user cancels;
            // failed or declined installs still return true.
            AutoloaderStatusThreadHelper.RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileType, ZALDETIA.AutoloaderLib.Resources.Strings.ApplicationInstall);
            AutoloaderStatusThreadHelper.RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, ZALDETIA.AutoloaderLib.Resources.Strings.CheckingForApplicationsToInstall);

            foreach (ApplicationInstall i in Installs)
            {
                // Cancelling is checked once before each entry, so an install already running
                // finishes before the loop stops.
                if (ThreadHelper.oThreadedUI.Canceled)
                {
                    return false;
                }

                AutoloaderStatusThreadHelper.RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, string.Format(ZALDETIA.AutoloaderLib.Resources.Strings.ProcessingFile, i.FileName));

                PostMessageToLogFile("Checking application " + i.FileName, "UpdateApplicationInstalls");

                if (AdminCheck(i.RequireAdmin))
                {
                    if (!ApplicationInstalled(i) && !DoNotAskToInstallApplication(i))
                    {
                        PostMessageToLogFile(i.FileName + " can be installed", "UpdateApplicationInstalls");

                        InstallNewApplication ina = new InstallNewApplication(i);

                        if (this.ApplicationIconActual != null)
                        {
                            ina.Icon = this.ApplicationIconActual;
                        }

                        // On Yes, the never-ask value is written only if InstallApplication
                        // succeeds. On any other result, it is written whenever the user ticked
                        // NeverInstall.
                        if (ina.ShowDialog() == DialogResult.Yes)
                        {
                            if (InstallApplication(i))
                            {
                                if (ina.NeverInstall)
                                {
                                    PostMessageToLogFile("User does not want to be prompted again about installing " + i.FileName, "UpdateApplicationInstalls");

                                    WriteDoNotInstallRegistryKey(i);
                                }
                            }
                        }
                        else
                        {
                            PostMessageToLogFile("user does not want to install " + i.FileName, "UpdateApplicationInstalls");

                            if (ina.NeverInstall)
                            {
                                PostMessageToLogFile("user never wants to install " + i.FileName, "UpdateApplicationInstalls");

                                WriteDoNotInstallRegistryKey(i);
                            }
                        }
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// The first test checks the role on the current Windows token. If that fails, the code
        /// lists the local administrators group through the WinNT directory provider and compares
        /// each member's Name with Environment.UserName. String.Equals makes that comparison
        /// case-sensitive, and the domain is not compared. Any exception gives false.
        /// </summary>
        private bool IsAnAdministrator()
        {
            bool isAdmin = false;

            try
            {
                WindowsIdentity id = WindowsIdentity.GetCurrent();

                WindowsPrincipal principal = new WindowsPrincipal(id);

                isAdmin = principal.IsInRole(WindowsBuiltInRole.Administrator);

                if (!isAdmin)
                {
                    //wow windows 64 bit users may not be identified using this process
                    //so check for local administrator membership
                    DirectoryEntry AD = new DirectoryEntry("WinNT://" + Environment.MachineName + ",Computer");
                    DirectoryEntry admins = AD.Children.Find("administrators", "group");

                    object members = admins.Invoke("members", null);
                    string user = Environment.UserName;

                    foreach (object x in (System.Collections.IEnumerable)members)
                    {
                        DirectoryEntry d = new DirectoryEntry(x);

                        if (d.Name.Equals(user))
                        {
                            isAdmin = true;
                            break;
                        }
                    }
                }
            }
            catch
            {
                isAdmin = false;
            }

            return isAdmin;
        }

        /// <summary>
        /// Entries that need no admin rights always pass. The others pass only if IsAnAdministrator
        /// returns true.
        /// </summary>
        private bool AdminCheck(bool RequireAdmin)
        {
            //are they any admin
            if (RequireAdmin)
            {
                return IsAnAdministrator();
            }

            return true;
        }

        /// <summary>
        /// Install a specific application
        /// </summary>
        /// <returns>True if successful, false otherwise</returns>
        public bool InstallApplication(ApplicationInstall ai)
        {
            // The data access module writes the downloaded zip into the temp folder and returns
            // the zip name and the installer name through the two ref strings. Path.GetTempPath
            // ends with a directory separator, so plain concatenation builds full paths. The
            // result is true when the installer started and exited; its exit code is not checked.
            bool bResult = false;

            PostMessageToLogFile("User has choosen to install application (" + ai.FileName + ")", "InstallApplication");

            string InstallerName = null;
            string ZipFilename = null;

            PostMessageToLogFile("Starting download of application", "InstallApplication");

            if (DataAccessModule.DownloadApplicationInstaller(ai.ID, UpdateServer, SessionID, Path.GetTempPath(), ref InstallerName, ref ZipFilename, true, ai.TotalChunks, ai.FileName) == AutoloaderReturnCode.Success)
            {
                PostMessageToLogFile("Finished download of application", "InstallApplication");

                PostMessageToLogFile("Starting unzip of application", "InstallApplication");

                if (File.Exists(Path.GetTempPath() + ZipFilename))
                {
                    // Every entry ("*") is extracted into the temp folder, next to the zip, which
                    // is where the installer name is then looked up.
                    QuickZip.Unzip(Path.GetTempPath() + ZipFilename, Path.GetTempPath(), true, false, true, "*");

                    PostMessageToLogFile("Finished unzip of application", "InstallApplication");

                    PostMessageToLogFile("Launching Installer", "InstallApplication");

                    //need to launch the application install
                    Process pr = new Process();
                    ProcessStartInfo psi = new ProcessStartInfo();
                    psi.FileName = Path.GetTempPath() + InstallerName;
                    pr.StartInfo = psi;

                    // Process.Start returns false when no new process was started. A missing file
                    // raises an exception instead, and that exception is not caught here.
                    if (pr.Start())
                    {
                        // WaitForExit blocks the calling thread until the installer process ends.
                        pr.WaitForExit();
                        PostMessageToLogFile("Installer has finished", "InstallApplication");

                        bResult = true;
                    }
                    else
                    {
                        PostMessageToLogFile("Installer could not be started", "InstallApplication");
                    }
                }
                else
                {
                    PostMessageToLogFile("The zipped installer could not be found", "InstallApplication");
                }
            }
            else
            {
                PostMessageToLogFile("An error occurred downloading the installer", "InstallApplication");
            }

            return bResult;
        }

        /// <summary>
        /// Records, in the current user's registry, a value named after the installer's file name.
        /// DoNotAskToInstallApplication reads that value back. Any write failure is swallowed, so
        /// the user may be asked again next time.
        /// </summary>
        private void WriteDoNotInstallRegistryKey(ApplicationInstall ai)
        {
            RegistryKey rkCurrent = Registry.CurrentUser;

            try
            {
                ModifyRegistry.Write(rkCurrent, "SOFTWARE\\MelviNia\\ApplicationInstaller", ai.FileName, true);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Any non-empty value under the file name means the user declined for good. A registry
        /// error also counts as declined, so an unreadable key suppresses the prompt rather than
        /// repeating it.
        /// </summary>
        private bool DoNotAskToInstallApplication(ApplicationInstall ai)
        {
            bool bResult = false;

            RegistryKey rkCurrent = Registry.CurrentUser;

            try
            {
                string Value = ModifyRegistry.Read(rkCurrent, "SOFTWARE\\MelviNia\\ApplicationInstaller", ai.FileName);

                if (!String.IsNullOrEmpty(Value))
                {
                    bResult = true;
                }
            }
            catch (Exception ex)
            {
                bResult = true;

                PostMessageToLogFile("Error occurred reading registry " + ex.Message, "DoNotAskToInstallApplication");
            }

            return bResult;
        }

        /// <summary>
        /// The hive is chosen from RegistryKeyLocation, with every value other than CurrentUser
        /// going to LocalMachine. The application counts as installed if the named value is
        /// non-empty at the given path or at its WOW6432Node variant. Any exception also counts as
        /// installed, so the application is not offered.
        /// </summary>
        private bool ApplicationInstalled(ApplicationInstall ai)
        {
            bool bResult = false;

            RegistryKey rkInstall;

            if (ai.RegistryKeyLocation == RegistryKeyLocationType.CurrentUser)
            {
                rkInstall = Registry.CurrentUser;
            }
            else
            {
                rkInstall = Registry.LocalMachine;
            }

            try
            {
                //check on a 32 bit machine
                string LocalMachine = ai.InstalledRegistryKeyPath;

                //check on a 64 bit machine
                //replace the section
                //SOFTWARE\
                //with
                //SOFTWARE\WOW6432Node\

                string LocalMachine64 = LocalMachine.Substring(0, LocalMachine.IndexOf("\\")) + "\\WOW6432Node" + LocalMachine.Substring(LocalMachine.IndexOf("\\"), (LocalMachine.Length - LocalMachine.IndexOf("\\")));

                // The variant path inserts WOW6432Node after the first path segment. For example,
                // SOFTWARE\Vendor\App becomes SOFTWARE\WOW6432Node\Vendor\App. A path with no
                // backslash makes IndexOf return -1, Substring then throws, and the catch treats
                // the application as installed.
                string Value = ModifyRegistry.Read(rkInstall, ai.InstalledRegistryKeyPath, ai.InstalledRegistryKeyName);

                if (!String.IsNullOrEmpty(Value))
                {
                    bResult = true;
                }

                Value = ModifyRegistry.Read(rkInstall, LocalMachine64, ai.InstalledRegistryKeyName);

                if (!String.IsNullOrEmpty(Value))
                {
                    bResult = true;
                }
            }
            catch (Exception ex)
            {
                bResult = true;

                PostMessageToLogFile("Error occurred reading registry " + ex.Message, "ApplicationInstalled");
            }

            return bResult;
        }

        #endregion

        #region Product Knowledge Deletion Processing

        /// <summary>
        /// Carry out the deletion of any product knowledge versions
        /// that have been marked for deletion
        /// </summary>
        /// <param name="rootDirectory">The root directory</param>
        public void PerformPKDeletes(string rootDirectory)
        {
            // Only the top level of rootDirectory is scanned. A matching .don file next to a .del
            // file marks it as done, and that .del file is skipped on later runs. The .don file is
            // created only when processing succeeds, so failed files are tried again on the next
            // call.
            string[] sThebigList = Directory.GetFiles(rootDirectory, @"PKToDelete*.del", SearchOption.TopDirectoryOnly);
            foreach (string filename in sThebigList)
            {
                if (!File.Exists(filename.Replace(".del", ".don")))
                {
                    if (ProcessPKDeleteFile(filename))
                    {
                        File.Create(filename.Replace(".del", ".don")); //keeps track of the file that have been processed (who knows when they will actually be physically deleted)
                    }
                    else
                    {
                        PostMessageToLogFile("Failed to process file: " + filename, "PerformPKDeletes");
                    }
                }
            }
        }

        #endregion

        #region Dot Net Update Processing

        /// <summary>
        /// Update the requested dot net version to the user's machine
        /// </summary>
        /// <param name="dotNetVersion">The dot net version</param>
        /// <returns>True if successful, false otherwise</returns>
        public bool UpdateDotNetVersion(string dotNetVersion, string iconLocation, bool silentMode)
        {
            // In silent mode no dialog appears: dlgResult stays OK, the download flag passed is
            // false and the installer gets the /q argument. Otherwise the user's choice in
            // DotNetUpdateNeeded decides. The download, unzip and launch steps match
            // InstallApplication.
            bool bResult = false;
            DialogResult dlgResult = DialogResult.OK;

            if (!silentMode)
            {
                //give feedback to the user stating that they do not 
                //have the required dot net version installed
                //asking them if they want to download and install it

                DotNetUpdateNeeded dnun = new DotNetUpdateNeeded(dotNetVersion);

                // The icon is loaded only when the file exists, so a missing icon path keeps the
                // dialog's default icon.
                if (File.Exists(iconLocation))
                {
                    dnun.Icon = new Icon(iconLocation);
                }

                dlgResult = dnun.ShowDialog();
            }

            if (dlgResult == DialogResult.OK)
            {
                PostMessageToLogFile("User has choosen to install dot net update", "UpdateDotNetVersion");

                // The server is asked whether it has this version before any download. A missing
                // version is logged and returns false without trying to download.
                if (DataAccessModule.DoesDotNetVersionExist(dotNetVersion, UpdateServer, SessionID))
                {
                    string InstallerName = null;
                    string ZipFilename = null;

                    PostMessageToLogFile("Starting download of dot net installer", "UpdateDotNetVersion");

                    if (DataAccessModule.DownloadDotNetFrameworkInstaller(dotNetVersion, UpdateServer, SessionID, Path.GetTempPath(), ref InstallerName, ref ZipFilename, !silentMode) == AutoloaderReturnCode.Success)
                    {
                        PostMessageToLogFile("Finished download of dot net installer", "UpdateDotNetVersion");

                        PostMessageToLogFile("Starting unzip of dot net installer", "UpdateDotNetVersion");

                        if (File.Exists(Path.GetTempPath() + ZipFilename))
                        {
                            QuickZip.Unzip(Path.GetTempPath() + ZipFilename, Path.GetTempPath(), true, false, true, "*");

                            PostMessageToLogFile("Finished unzip of dot net installer", "UpdateDotNetVersion");

                            PostMessageToLogFile("Launching Installer", "UpdateDotNetVersion");

                            //need to launch the dot net install
                            Process pr = new Process();
                            ProcessStartInfo psi = new ProcessStartInfo();
                            psi.FileName = Path.GetTempPath() + InstallerName;

                            if (silentMode)
                            {
                                psi.Arguments = "/q";
                            }

                            pr.StartInfo = psi;

                            if (pr.Start())
                            {
                                pr.WaitForExit();
                                PostMessageToLogFile("Installer has finished", "UpdateDotNetVersion");

                                bResult = true;
                            }
                            else
                            {
                                PostMessageToLogFile("Installer could not be started", "UpdateDotNetVersion");
                            }
                        }
                        else
                        {
                            PostMessageToLogFile("The zipped installer could not be found", "UpdateDotNetVersion");
                        }
                    }
                    else
                    {
                        PostMessageToLogFile("An error occurred downloading the dot net installer", "UpdateDotNetVersion");
                    }
                }
                else
                {
                    PostMessageToLogFile("dot net version " + dotNetVersion + " does not exist on the server.  The application cannot continue without this update", "UpdateDotNetVersion");
                }
            }
            else
            {
                //update didn't occur
                PostMessageToLogFile("User has choosen to not install the dot net update", "UpdateDotNetVersion");
            }

            return bResult;
        }

        #endregion

        #region Update Help Processing

        /// <summary>
        /// Gets the latest PK version from the server and inserts it into the local database
        /// This is an alias to GetMostRecentPKVer until the service is updated to support
        /// pkversion 0 as being the most recent
        /// </summary>
        /// <param name="configuratorID">The configurator ID will be overwrote only if best not empty guid</param>
        /// <param name="pkVersion">Will be overwrote with the best version available</param>
        /// <returns>True on success, false otherwise</returns>
        public bool GetPKVer(ref System.Guid configuratorID, ref string workingPath, ref int configuratorVersion, ref int pkVersion, System.Guid versionID, ref int nLocalDataAccessType, ref int nPKType, ref int nIncrementalPKType, 
            ref int nCompiledDLLType)
        {
            // Returns false without touching any ref parameter when the session is invalid or the
            // server call fails. On success, ParseVersionsXML fills the ref parameters from the
            // returned XML, including versionID itself.
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if (!IsSessionIdValid())
            {
                return false;
            }

            string strVersionsXML = "";

            //Gets most recent PK Version
            AutoloaderReturnCode rc = m_oDataAccessModule.GetPKVersion2(ref strVersionsXML, versionID, this.UpdateServer, this.SessionID);
            if (rc == AutoloaderReturnCode.Success)
            {
                ParseVersionsXML(strVersionsXML, ref versionID, ref workingPath, ref nLocalDataAccessType, ref nPKType, ref nIncrementalPKType,  ref configuratorID, ref configuratorVersion, ref pkVersion, ref nCompiledDLLType);
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest product knowledge version from server " + this.UpdateServer, "AutoloaderLib.GetMostRecentPKVer");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Gets the requested PK version from the server and inserts it into the local database
        /// </summary>
        /// <param name="configuratorID">The configurator ID</param>
        /// <param name="configuratorVersion">The configurator version</param>
        /// <param name="pkVersion">The PK version</param>
        /// <param name="PKDLLInfo">The PK DLL Information</param>
        /// <returns>True on success, false otherwise</returns>
        public bool GetConfiguratorVersionID(ref System.Guid versionID, ref string workingPath, System.Guid configuratorID, int configuratorVersion, int pkVersion, ref int LocalDataAccessType, ref int PKType, ref int IncrementalPKType,
            ref PKDLLInfoList pkDLLInfo, ref string PKDLLListXML, ref int CompiledDLLType, ref PKDependencyList PKDependencies)
        {
            // The PK dependencies and the DLL list both arrive as Base64 text of compressed bytes.
            // Each is decoded, decompressed and turned back into text. PKDependencies is replaced
            // only when the server sent dependencies, and PKDLLListXML is returned unchanged when
            // it is empty.
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if (!IsSessionIdValid())
            {
                return false;
            }

            //do not want to send the dll list with this call
            //I want to compress it and send it afterwards (as it may very well be a 30+ Meg!!)
            string strVersionsXML = "";
            string strPKDLLListXML_ = "";
            string strPKDependencies = string.Empty;

            AutoloaderReturnCode rc = m_oDataAccessModule.GetVersionID2(configuratorID, configuratorVersion, pkVersion, ref strVersionsXML, ref PKDLLListXML, ref strPKDLLListXML_, this.UpdateServer, this.SessionID, ref strPKDependencies);

            if (rc == AutoloaderReturnCode.Success)
            {
                if (!String.IsNullOrEmpty(strPKDependencies))
                {
                    // The compression library's license key is set before each decompression call.
                    Licenser.LicenseKey = XCEED_LICENSE;

                    // The order is Base64 text to compressed bytes, then decompressed bytes, then
                    // text with Encoding.Default, which is the system's ANSI code page on the .NET
                    // Framework. Invalid Base64 makes Convert throw, and that exception is not
                    // caught here.
                    byte[] CompressedData = Convert.FromBase64String(strPKDependencies);

                    byte[] UncompressedData = QuickCompression.Decompress(CompressedData);

                    strPKDependencies = System.Text.Encoding.Default.GetString(UncompressedData);

                    PKDependencies = new PKDependencyList();
                    PKDependencies.LoadSerialization(strPKDependencies);
                }

                if (PKDLLListXML != null && PKDLLListXML.Length > 0)
                {
                    //PKDLLListXML is an XML Document
                    //so convert it to a string
                    Licenser.LicenseKey = XCEED_LICENSE;

                    byte[] CompressedData = Convert.FromBase64String(PKDLLListXML);

                    byte[] UncompressedData = QuickCompression.Decompress(CompressedData);

                    PKDLLListXML = System.Text.Encoding.Default.GetString(UncompressedData);
                }
                



                // The version XML is parsed only after both payloads have been decoded, so a
                // decoding exception leaves the version ref parameters untouched.
                ParseVersionsXML(strVersionsXML, ref versionID, ref workingPath, ref LocalDataAccessType, ref PKType, ref IncrementalPKType, ref configuratorID, ref configuratorVersion, ref pkVersion, ref CompiledDLLType);
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest product knowledge version from server " + this.UpdateServer, "AutoloaderLib.GetMostRecentPKVer");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Gets the requested PK version from the server and inserts it into the local database
        /// </summary>
        /// <param name="configuratorID">The configurator ID</param>
        /// <param name="configuratorVersion">The configurator version</param>
        /// <param name="pkVersion">The PK version</param>
        /// <returns>True on success, false otherwise</returns>
        public bool GetPKVersionInformation(ref System.Guid versionID, ref string workingPath, System.Guid configuratorID, int configuratorVersion, int pkVersion, 
            ref int LocalDataAccessType, ref int PKType, ref int IncrementalPKType, ref int CompiledDLLType)
        {
            //default to version 1 be backwardly compatible
            int autoloaderServicesVersion;
            // A server with no entry for the services in the version map is treated as version 1.
            // Fallback happens only when versioning is enabled and the version is below 3. For
            // example, a version of 2 uses GetConfiguratorVersionID, while 3, or versioning
            // disabled, uses the call below.
            if (!ZALDETIA.Autoloader.Versioning.ApplicationVersioning.ServerVersionMapping.TryGetValue("AutoloaderServices", out autoloaderServicesVersion))
                autoloaderServicesVersion = 1;

            if (ZALDETIA.Autoloader.Versioning.ApplicationVersioning.Enabled && autoloaderServicesVersion < 3)
            {
                //use old method if the server doesn't have the proper version of the services
                PKDLLInfoList pkDLLInfoList = new PKDLLInfoList();
                PKDependencyList PKDependencies = new PKDependencyList();
                string PKDLLList = "";
                return GetConfiguratorVersionID(ref versionID, ref workingPath, configuratorID, configuratorVersion, pkVersion,
                    ref LocalDataAccessType, ref PKType, ref IncrementalPKType, ref pkDLLInfoList, ref PKDLLList, ref CompiledDLLType, ref PKDependencies);
            }

            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if (!IsSessionIdValid())
            {
                return false;
            }

            string pkVersionXML = "";

            // The request and response travel as serialized parameter objects. An empty
            // PKVersionXML in a successful response leaves every ref parameter unchanged, but the
            // method still returns true.
            GetPKVersionInformationInputParams inParams = new GetPKVersionInformationInputParams();
            inParams.ConfiguratorID = configuratorID;
            inParams.PKVersion = pkVersion;
            inParams.ConfiguratorVersion = configuratorVersion;

            string inputParams = inParams.GetSerialization();
            string outputParams = string.Empty;
            AutoloaderReturnCode rc = m_oDataAccessModule.GetPKVersionInformation(inputParams, out outputParams, this.UpdateServer, this.SessionID);

            if (rc == AutoloaderReturnCode.Success)
            {
                var attr = new GetPKVersionInformationOutputParams();
                attr.LoadSerialization(outputParams);

                pkVersionXML = attr.PKVersionXML;

                if(!string.IsNullOrEmpty(pkVersionXML))
                {
                    ParseVersionsXML(pkVersionXML, ref versionID, ref workingPath, ref LocalDataAccessType, ref PKType, ref IncrementalPKType, ref configuratorID, ref configuratorVersion, ref pkVersion, ref CompiledDLLType);
                }
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest product knowledge version from server " + this.UpdateServer, "AutoloaderLib.GetPKVersionInformation");
                return false;
            }

            return true;
        }

        #endregion
    }
}
