/*
 * Handles client-side update tasks for the autoloader. It offers optional application installs,
 * processes pending product-knowledge delete files, checks for and installs .NET Framework
 * versions, fetches product-knowledge version data from the update server, and runs local database
 * processing per brand. Application installs run from UpdateApplicationInstalls through an admin
 * check, two registry checks and a dialog shown on the UI thread. InstallApplication then
 * downloads, unzips and runs an installer from the temp folder and waits for it to exit. The
 * product-knowledge calls share the lazily created data access module, the session ID and the
 * update server. Each reads the server version mapping to choose between an older combined request
 * and newer separate ones, then ParseVersionsXML fills the caller's ref arguments. Most failures
 * are logged and returned as false or empty results.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Security.Principal;
using System.Windows.Forms;
using Microsoft.Win32;
using ZALDETIA.AutoloaderLib.Versioning;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        #region Application Install Functions

        /// <summary>
        /// Walks the install list in order. An install is offered only when the admin requirement
        /// is met, the application is not found in the registry and the user has not opted out.
        /// Returns false as soon as the UI reports cancellation, so later entries are left
        /// unchecked. Otherwise returns true once the list is done, whatever each install's
        /// outcome.
        /// </summary>
        public bool UpdateApplicationInstalls(AutoloaderStatusThreadHelper ThreadHelper, ApplicationInstalls Installs, Form ParentForm)
        {
            // Status text goes through the helper's delegates and threaded UI object rather than
            // setting controls directly.
            AutoloaderStatusThreadHelper.RunDelegateOnThreadedUI
                (ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileType, Resources.Strings.ApplicationInstall);

            AutoloaderStatusThreadHelper.RunDelegateOnThreadedUI
                (ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, Resources.Strings.CheckingForApplicationsToInstall);

            foreach (ApplicationInstall ai in Installs)
            {
                // Cancellation is checked before each item, so an install already in progress
                // finishes and only the next item is skipped.
                if (ThreadHelper.oThreadedUI.Canceled)
                {
                    return false;
                }

                AutoloaderStatusThreadHelper.RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, string.Format(Resources.Strings.ProcessingFile, ai.FileName));
                PostMessageToLogFile("Checking application " + ai.FileName, "UpdateApplicationInstalls");
                // The checks short-circuit left to right: the admin test, which may query the
                // local group and the token, runs first, and the registry lookups run only for
                // users who pass it. ApplicationInstalled and DoNotAskToInstallApplication both
                // return true on a registry error, so an unreadable registry suppresses the
                // prompt.
                if (AdminCheck(ai.RequireAdmin) && !ApplicationInstalled(ai) && !DoNotAskToInstallApplication(ai))
                {
                    PostMessageToLogFile(ai.FileName + " can be installed", "UpdateApplicationInstalls");
                    bool neverInstall;

                    // The dialog reports two things: the Yes/other answer, and through
                    // neverInstall whether the user asked never to be prompted again for this
                    // application.
                    DialogResult dialogResult = ShowInstallApplicationForm(ai, ApplicationIconActual, ParentForm, out neverInstall);

                    // Stays empty only when the user chose Yes but the install failed. That case
                    // is never recorded as do-not-ask, so the prompt comes back next run.
                    string sSecondLogMsg = string.Empty;

                    if (dialogResult == DialogResult.Yes)
                    {
                        if (InstallApplication(ai))
                        {
                            sSecondLogMsg = "User does not want to be prompted again about installing " + ai.FileName;
                        }
                    }
                    else
                    {
                        PostMessageToLogFile("user does not want to install " + ai.FileName, "UpdateApplicationInstalls");
                        sSecondLogMsg = "user never wants to install " + ai.FileName;
                    }

                    // The opt-out key is written only when the user asked never to be prompted and
                    // the install either succeeded or was declined. Example: Yes plus never-ask
                    // with a successful install writes the key; the same choice with a failed
                    // download does not.
                    if (neverInstall && !string.IsNullOrEmpty(sSecondLogMsg))
                    {
                        PostMessageToLogFile(sSecondLogMsg, "UpdateApplicationInstalls");
                        WriteDoNotInstallRegistryKey(ai);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// When called from a worker thread it re-invokes itself on the parent form's thread and
        /// returns that result. On the UI thread, or with no parent form, it builds and shows the
        /// dialog directly.
        /// </summary>
        private DialogResult ShowInstallApplicationForm(ApplicationInstall ApplicationInstall, Icon Icon, Form ParentForm, out bool NeverInstall)
        {
            if (ParentForm != null && ParentForm.InvokeRequired)
            {
                // The fourth slot stands in for the out parameter. Invoke runs the delegate
                // through reflection, which writes the out value back into this array, so args[3]
                // holds NeverInstall after the call returns.
                object[] args = new object[] { ApplicationInstall, Icon, ParentForm, false };
                var result = (DialogResult)ParentForm.Invoke(new ShowInstallApplicationFormDelegate(ShowInstallApplicationForm), args);
                NeverInstall = Convert.ToBoolean(args[3]);
                return result;
            }
            else
            {
                var dialog = new InstallNewApplication(ApplicationInstall);

                if (Icon != null)
                {
                    dialog.Icon = Icon;
                }

                // ShowDialog blocks until the user closes the form, so NeverInstall is read
                // afterwards and reflects the dialog's final state.
                var result = dialog.ShowDialog(ParentForm);
                NeverInstall = dialog.NeverInstall;
                return result;
            }
        }

        /// <summary>
        /// Tries three tests in turn and stops at the first success. First, the current principal's
        /// Administrator role. Second, the user name among the members of the local administrators
        /// group. Third, whether the token can be elevated. Any exception returns false, so an
        /// error during the group lookup also skips the elevation test.
        /// </summary>
        private bool IsAnAdministrator()
        {
            bool retVal = false;

            try
            {
                WindowsIdentity identity = WindowsIdentity.GetCurrent();
                WindowsPrincipal principal = new WindowsPrincipal(identity);
                retVal = principal.IsInRole(WindowsBuiltInRole.Administrator);
                if (retVal == false)
                {
                    // Queries the local machine's administrators group through the WinNT directory
                    // provider. This catches users listed in the group whose principal does not
                    // report the Administrator role.
                    System.DirectoryServices.DirectoryEntry myEntry = new System.DirectoryServices.DirectoryEntry("WinNT://" + System.Environment.MachineName + ",Computer");
                    var members = myEntry.Children.Find("administrators", "group").Invoke("members", null);
                    string name = Environment.UserName;

                    foreach (object groupMember in (System.Collections.IEnumerable)members)
                    {
                        System.DirectoryServices.DirectoryEntry member = new System.DirectoryServices.DirectoryEntry(groupMember);
                        // Compares bare account names with the default case-sensitive ordinal
                        // Equals; no domain part takes part in the match.
                        if (member.Name.Equals(name))
                        {
                            retVal = true;
                            break;
                        }
                    }
                }

                if (retVal == false)
                {
                    // for adfs, the administrator role is removed from the windowsprincipal
                    // it is added as a group
                    retVal = UserCanElevate();
                }
            }
            catch
            {
                retVal = false;
            }

            return retVal;
        }

        /// <summary>
        /// Reads the token's elevation type through GetTokenInformation on Windows NT version 6 or
        /// later; earlier systems return false. A Limited token (filtered, with a linked full
        /// token) or a Full token counts as able to elevate. Default, or any other value, does not.
        /// </summary>
        private static bool UserCanElevate()
        {
            bool result = false;

            if (Environment.OSVersion.Platform == PlatformID.Win32NT && Environment.OSVersion.Version.Major >= 6)
            {
                WindowsIdentity identity = WindowsIdentity.GetCurrent();
                // The elevation type comes back as one int-sized value, so a buffer of that size
                // is enough. The finally block frees it whether or not the call succeeds.
                int tokenInfoLength = Marshal.SizeOf(typeof(int));
                IntPtr tokenInformation = Marshal.AllocHGlobal(tokenInfoLength);
                try
                {
                    // A failed call turns the last Win32 error into an exception.
                    // IsAnAdministrator catches it and reports false.
                    if (!GetTokenInformation(identity.Token, TokenInformationClass.TokenElevationType, tokenInformation, tokenInfoLength, out tokenInfoLength))
                    {
                        Exception ex = Marshal.GetExceptionForHR(Marshal.GetHRForLastWin32Error());
                        throw new InvalidOperationException("Couldn't get token information", ex);
                    }

                    var elevationType = (TokenElevationType)Marshal.ReadInt32(tokenInformation);

                    switch (elevationType)
                    {
                        case TokenElevationType.TokenElevationTypeDefault:
                            result = false;
                            break;
                        case TokenElevationType.TokenElevationTypeLimited:
                            result = true;
                            break;
                        case TokenElevationType.TokenElevationTypeFull:
                            result = true;
                            break;
                        default:
                            result = false;
                            break;
                    }
                }
                finally
                {
                    if (tokenInformation != IntPtr.Zero) Marshal.FreeHGlobal(tokenInformation);
                }
            }

            return result;
        }

        private bool AdminCheck(bool RequireAdmin)
        {
            // True when no admin rights are needed; otherwise the full administrator test decides.
            // Inside the second operand RequireAdmin is already known to be true.
            return !RequireAdmin || (RequireAdmin && IsAnAdministrator());
        }

        /// <summary>
        /// Downloads the installer archive for this application into the user's temp folder and
        /// unzips it there. It then runs the extracted file named by the download and blocks until
        /// it exits. Returns true whenever the process started; the installer's exit code is not
        /// examined.
        /// </summary>
        private bool InstallApplication(ApplicationInstall ai)
        {
            bool retVal = false;
            PostMessageToLogFile("User has choosen to install application (" + ai.FileName + ")", "InstallApplication");
            string DLLName = null;
            string installerFileName = null;
            PostMessageToLogFile("Starting download of application", "InstallApplication");

            // The download fills DLLName with the file to run after unzipping and
            // installerFileName with the archive name, both relative to the temp folder. The chunk
            // count and file name come from the install entry.
            AutoloaderReturnCode result = DataAccessModule.DownloadApplicationInstaller(ai.ID, UpdateServer, SessionID, Path.GetTempPath(), out DLLName, out installerFileName, true, ai.TotalChunks, ai.FileName);

            if (result == AutoloaderReturnCode.Success)
            {
                PostMessageToLogFile("Finished download of application", "InstallApplication");
                PostMessageToLogFile("Starting unzip of application", "InstallApplication");

                // Path.GetTempPath ends with a directory separator, so plain concatenation gives a
                // full path here and for the executable below.
                if (File.Exists(Path.GetTempPath() + installerFileName))
                {
                    // Unzip the DLL
                    UnzipFiles(Path.GetTempPath() + installerFileName, Path.GetTempPath());

                    PostMessageToLogFile("Finished unzip of application", "InstallApplication");
                    PostMessageToLogFile("Launching Installer", "InstallApplication");

                    Process myProcess = new Process();
                    ProcessStartInfo myProcessInfo = new ProcessStartInfo();
                    myProcessInfo.FileName = Path.GetTempPath() + DLLName;
                    myProcess.StartInfo = myProcessInfo;

                    // WaitForExit blocks this thread for the whole install. An exception thrown by
                    // Start is not caught here and goes up to UpdateApplicationInstalls.
                    if (myProcess.Start())
                    {
                        myProcess.WaitForExit();
                        PostMessageToLogFile("Installer has finished", "InstallApplication");
                        retVal = true;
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

            return retVal;
        }

        /// <summary>
        /// Records the opt-out as a value named after the application's file name under a per-user
        /// key. DoNotAskToInstallApplication later treats any non-empty value there as do-not-ask.
        /// Write errors are swallowed, so in that case the user will be prompted again.
        /// </summary>
        private void WriteDoNotInstallRegistryKey(ApplicationInstall ai)
        {
            RegistryKey hk = Registry.CurrentUser;
            try
            {
                ModifyRegistry.Write(hk, "SOFTWARE\\MelviNia\\ApplicationInstaller", ai.FileName, true);
            }
            catch
            {
                // Do nothing
            }
        }

        /// <summary>
        /// True when the per-user opt-out value exists with non-empty content. Also true when
        /// reading the registry throws, so errors lean towards not prompting.
        /// </summary>
        private bool DoNotAskToInstallApplication(ApplicationInstall ai)
        {
            bool retVal = false;
            RegistryKey hk = Registry.CurrentUser;
            try
            {
                string isInstalled = ModifyRegistry.Read(hk, "SOFTWARE\\MelviNia\\ApplicationInstaller", ai.FileName);
                if (!string.IsNullOrEmpty(isInstalled))
                {
                    retVal = true;
                }
            }
            catch (Exception ex)
            {
                retVal = true;
                PostMessageToLogFile("Error occurred reading registry " + ex.Message, "DoNotAskToInstallApplication");
            }
            return retVal;
        }

        /// <summary>
        /// Chooses the hive from RegistryKeyLocation, then reads the configured value name from
        /// both the given path and its 32-bit redirected twin. Reports installed if either read
        /// returns a non-empty value.
        /// </summary>
        private bool ApplicationInstalled(ApplicationInstall ai)
        {
            bool retVal = false;
            RegistryKey hk;
            if (ai.RegistryKeyLocation == RegistryKeyLocations.CurrentUser)
            {
                hk = Registry.CurrentUser;
            }
            else
            {
                hk = Registry.LocalMachine;
            }
            try
            {
                string Path = ai.InstalledRegistryKeyPath;
                string Path64bit = Path;
                // Inserts WOW6432Node after the first path segment, so SOFTWARE\A\B becomes
                // SOFTWARE\WOW6432Node\A\B, where 32-bit installs register on 64-bit Windows. With
                // no backslash in the path, IndexOf returns -1 and Substring throws, and the catch
                // below then reports the application as installed.
                Path64bit = Path64bit.Substring(0, Path64bit.IndexOf("\\")) + "\\WOW6432Node" + Path64bit.Substring(Path64bit.IndexOf("\\"), Path64bit.Length - Path64bit.IndexOf("\\"));
                string isInstalled = ModifyRegistry.Read(hk, Path, ai.InstalledRegistryKeyName);
                if (!string.IsNullOrEmpty(isInstalled))
                {
                    retVal = true;
                }
                isInstalled = ModifyRegistry.Read(hk, Path64bit, ai.InstalledRegistryKeyName);
                if (!string.IsNullOrEmpty(isInstalled))
                {
                    retVal = true;
                }
            }
            catch (Exception ex)
            {
                // Treating a registry error as installed means such an error never leads to an
                // install prompt.
                retVal = true;
                PostMessageToLogFile("Error occurred reading registry " + ex.Message, "ApplicationInstalled");
            }

            return retVal;
        }

        #endregion

        #region Perform Product Knowledge delete
        /// <summary>
        /// Processes every PKToDelete*.del file at the top level of rootDirectory once.
        /// </summary>
        public void PerformPKDeletes(string rootDirectory)
        {
            // A .don file beside a .del file marks it done, so it is skipped on later runs. The
            // marker is created and closed straight away only after ProcessPKDeleteFile succeeds,
            // so a failed file has no marker and is retried next time.
            foreach (string pkdeleteFileName in Directory.GetFiles(rootDirectory, "PKToDelete*.del", SearchOption.TopDirectoryOnly))
            {
                //If the .don file does not yet exist, create and process it
                if (!File.Exists(pkdeleteFileName.Replace(".del", ".don")))
                {
                    // Perform the delete
                    if (ProcessPKDeleteFile(pkdeleteFileName))
                    {
                        // Create the "all done" file
                        File.Create(pkdeleteFileName.Replace(".del", ".don")).Dispose();
                    }
                    else
                    {
                        // A failure is only logged; the loop carries on with the next delete file.
                        PostMessageToLogFile("Failed to process file: " + pkdeleteFileName, "PerformPKDeletes");
                    }
                }
            }
        }
        #endregion

        #region Check for and Launch updated DOTNET Frameworks
        /// <summary>
        /// Folds the unsupported-system case into false. On systems older than version 6, any check
        /// that needs release keys reports the version as missing.
        /// </summary>
        public bool DotNetVersionInstalled(Shared.DotNetVersionData version)
        {
            bool unsupportedOperationSystem;
            bool dotNetVersionInstalled = DotNetVersionInstalled(version, out unsupportedOperationSystem);
            if (unsupportedOperationSystem) return false;
            return dotNetVersionInstalled;
        }

        /// <summary>
        /// Picks one of three checks. With release keys on Windows version 6 or later, it compares
        /// the installed release key from the registry against the list. With release keys on older
        /// systems, it flags the system as unsupported. Without release keys, it looks for a
        /// subfolder named TargetVersion under the Windows folder plus InstallLocation.
        /// </summary>
        private bool DotNetVersionInstalled(Shared.DotNetVersionData version, out bool unsupportedOperationSystem)
        {
            bool retVal = false;
            unsupportedOperationSystem = false;

            // The \ReleaseKeys\ install location marks a release-key check. With no keys supplied
            // the check passes outright, instead of falling through to a folder search under that
            // location.
            if (version.InstallLocation == "\\ReleaseKeys\\")
            {
                if (version.ReleaseKeys == null || version.ReleaseKeys.Count == 0)
                {
                    PostMessageToLogFile("New .net version check detected. However, the keys are not present. Assuming that client is newer than server - no actual check agianst the version will be made", "DotNetVersionInstalled");
                    return true;
                }
            }

            // the 4.5 framework is a different beast? It depends on the OS?
            // OS	Minimum .NET version	.NET release key
            // Windows 10	.NET Framework 4.6	393295
            // Windows 10	.NET Framework 4.5.2, .NET Framework 4.5.1, .NET Framework 4.5	379893
            // Windows 8.1	.NET Framework 4.5.2, .NET Framework 4.5.1, .NET Framework 4.5	378675
            if (Environment.OSVersion.Version.Major >= 6 && version.ReleaseKeys != null && version.ReleaseKeys.Count > 0)
            {
                // windows vista or greater
                int releaseKey = Get45KeyFromRegistry();
                // Passes as soon as the installed key is at least any one listed key, so the list
                // acts as alternatives and the smallest key decides. Example: installed 400
                // against keys 500 and 300 passes on 300.
                foreach (int key in version.ReleaseKeys)
                {
                    if (releaseKey >= key)
                    {
                        retVal = true;
                        // no need to keep looking
                        break;
                    }
                }
            }
            else if (Environment.OSVersion.Version.Major < 6 && version.ReleaseKeys != null && version.ReleaseKeys.Count > 0)
            {
                // not supported (e.g. windows XP, the ReleaseKeys version checking registry key is not available)
                unsupportedOperationSystem = true;
                // retVal is still false here, and the public wrapper also returns false for this
                // case.
                return retVal;
            }
            else
            {
                // 4.0 versioning methodology -- version is in install location

                // install location comes from the DotNetVersion.xml -- values are listed in DotNetVersion.XML
                string path = Environment.SystemDirectory.ToString();
                // Path by default is C:\Windows\System32 for Anycpu applications
                // remove SYSTEM32 from the path
                path = path.Substring(0, path.LastIndexOf("\\"));
                // add the install location for the versions
                path += version.InstallLocation;
                // A missing folder means the version is treated as not installed.
                if (Directory.Exists(path))
                {
                    foreach (string sDirName in Directory.GetDirectories(path))
                    {
                        // The name is cut after the last backslash of path, which relies on
                        // InstallLocation ending in a backslash. For path ...\X\ and child
                        // ...\X\abc the result is abc. It is lowercased before an exact match, so
                        // TargetVersion must be lowercase to match.
                        string sVer = sDirName.Substring(path.LastIndexOf("\\") + 1).ToLower();
                        if (sVer == version.TargetVersion)
                        {
                            retVal = true;
                            break;
                        }
                    }
                }
                else
                {
                    retVal = false;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Asks the user through a dialog. Only on OK, and only if the server has the requested
        /// version, it downloads, unzips and runs the installer from the temp folder and waits for
        /// it. Returns true only when the installer started and exited. A refusal, a missing server
        /// version, a download error or a failed start each return false after logging.
        /// </summary>
        public bool UpdateDotNetVersion(string dotNetVersion, string iconLocation)
        {
            bool retVal = false;
            DotNetUpdateNeeded dUpdate = new DotNetUpdateNeeded(dotNetVersion);
            // The icon is optional; without the file the dialog keeps its default icon.
            if (File.Exists(iconLocation))
            {
                dUpdate.Icon = new Icon(iconLocation);
            }
            // Shown modally with no owner, so this call blocks until the user answers.
            DialogResult result = dUpdate.ShowDialog();
            if (result == DialogResult.OK)
            {
                PostMessageToLogFile("User has choosen to install dot net update", "UpdateDotNetVersion");

                // Checked before downloading, so a version the server lacks is logged as such
                // rather than as a download error.
                if (DataAccessModule.DoesDotNetVersionExist(dotNetVersion, UpdateServer, SessionID))
                {
                    string DLLName = null;
                    string installerFileName = null;
                    PostMessageToLogFile("Starting download of dot net installer", "UpdateDotNetVersion");

                    // DLLName receives the file to run after unzipping and installerFileName the
                    // archive name, both in the temp folder.
                    AutoloaderReturnCode code = DataAccessModule.DownloadDotNetFrameworkInstaller(dotNetVersion, UpdateServer, SessionID, Path.GetTempPath(), out DLLName, out installerFileName, true);

                    if (code == AutoloaderReturnCode.Success)
                    {
                        PostMessageToLogFile("Finished download of dot net installer", "UpdateDotNetVersion");
                        PostMessageToLogFile("Starting unzip of dot net installer", "UpdateDotNetVersion");

                        if (File.Exists(Path.GetTempPath() + installerFileName))
                        {
                            // Unzip the DLL
                            UnzipFiles(Path.GetTempPath() + installerFileName, Path.GetTempPath());

                            PostMessageToLogFile("Finished unzip of dot net installer", "UpdateDotNetVersion");
                            PostMessageToLogFile("Launching Installer", "UpdateDotNetVersion");

                            using (Process myProcess = new Process())
                            {
                                myProcess.StartInfo = new ProcessStartInfo
                                {
                                    FileName = Path.GetTempPath() + DLLName
                                };

                                // Exceptions from Start are caught and logged here, leaving the
                                // result false.
                                try
                                {
                                    if (myProcess.Start())
                                    {
                                        myProcess.WaitForExit();
                                        PostMessageToLogFile("Installer has finished", "UpdateDotNetVersion");
                                        retVal = true;
                                    }
                                    else
                                    {
                                        PostMessageToLogFile("Installer could not be started", "UpdateDotNetVersion");
                                    }
                                }
                                catch (Exception execption)
                                {
                                    PostMessageToLogFile(string.Format("Installer has failed. Error message is {0}", execption.ToString()), "UpdateDotNetVersion");
                                }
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
                PostMessageToLogFile("User has choosen to not install the dot net update", "UpdateDotNetVersion");
            }

            return retVal;
        }
        #endregion

        #region Product Knowledge Related Functions
        /// <summary>
        /// Creates the data access module on first use and needs a valid session. On success it
        /// copies the fields present in the server's version XML into the ref arguments; fields
        /// absent from the XML keep their incoming values. versionID is a value parameter, so the
        /// version ID parsed from the XML updates only the local copy.
        /// </summary>
        public bool GetPKVer(ref Guid configuratorID, ref string workingPath, ref int configuratorVersion, ref int pkVersion, Guid versionID, ref int nLocalDataAccessType, ref int nPKType, ref int nIncrementalPKType, ref int nCompiledDLLType, ref System.DateTime releaseDate)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if (!IsSessionIdValid())
            {
                return false;
            }

            string VersionXML = "";

            if (m_oDataAccessModule.GetPKVersion2(ref VersionXML, versionID, UpdateServer, SessionID) == AutoloaderReturnCode.Success)
            {
                // Parsing throws on a malformed GUID, number or date, and that exception is not
                // caught here.
                ParseVersionsXML(VersionXML, ref versionID, ref workingPath, ref nLocalDataAccessType, ref nPKType, ref nIncrementalPKType, ref configuratorID, ref configuratorVersion, ref pkVersion, ref nCompiledDLLType, ref releaseDate);
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest product knowledge version from server " + UpdateServer, "AutoloaderLib.GetPKVer", true);
                return false;
            }
        }

        /// <summary>
        /// Gets the current version ID given the current product knowledge version
        /// </summary>
        /// <param name="configuratorID">client configurator id</param>
        /// <param name="pkVersion">Current product knowledge version number</param>
        public bool GetConfiguratorVersionID(ref Guid versionID, ref string workingPath, Guid configuratorID, int configuratorVersion, int pkVersion, ref int LocalDataAccessType, ref int PKType, ref int IncrementalPKType, ref PKDLLInfoList pkDLLInfo, ref string PKDLLListXML, ref int CompiledDLLType, ref PKDependencyList PKDependencies, ref System.DateTime ReleaseDate)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if (!IsSessionIdValid())
            {
                return false;
            }

            string VersionXML = "";
            string pkDLLInfoXML = "";
            var PKDependenciesData = string.Empty;

            var serverVersion = 1;
            // TryGetValue sets serverVersion to 0 when there is no AutoloaderServices entry, so it
            // is reset to 1 and an unlisted server is treated as the oldest.
            if (!ApplicationVersioning.ServerVersionMapping.TryGetValue("AutoloaderServices", out serverVersion)) serverVersion = 1;

            // The compression flag is true when versioning is off or the server reports version 9
            // or higher. Example: versioning on with server version 5 gives false.
            var useCompression9supported = !ApplicationVersioning.Enabled || serverVersion >= 9;

            if (m_oDataAccessModule.GetVersionID3(configuratorID, configuratorVersion, pkVersion, ref VersionXML, ref PKDLLListXML, ref pkDLLInfoXML, UpdateServer, SessionID, ref PKDependenciesData, useCompression9supported) == AutoloaderReturnCode.Success)
            {
                // Dependencies are replaced only when the server sent some; otherwise the caller's
                // list is left as passed in.
                if (!string.IsNullOrEmpty(PKDependenciesData))
                {
                    // Trailing NUL characters are trimmed after decompression, before the text is
                    // deserialised.
                    PKDependenciesData = DecompressData(PKDependenciesData).TrimEnd('\0');
                    PKDependencies = new PKDependencyList();
                    PKDependencies.LoadSerialization(PKDependenciesData);
                }

                if (PKDLLListXML != null && PKDLLListXML.Length > 0)
                {
                    PKDLLListXML = DecompressData(PKDLLListXML).TrimEnd('\0');
                }

                ParseVersionsXML(VersionXML, ref versionID, ref workingPath, ref LocalDataAccessType, ref PKType, ref IncrementalPKType, ref configuratorID, ref configuratorVersion, ref pkVersion, ref CompiledDLLType, ref ReleaseDate);
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest product knowledge version from server " + UpdateServer, "AutoloaderLib.GetConfiguratorVersionID", true);
                return false;
            }
        }

        /// <summary>
        /// Uses the separate version-information request when the server supports it. With
        /// versioning on and an AutoloaderServices version below 3, it falls back to
        /// GetConfiguratorVersionID and discards the DLL list and dependencies that call also
        /// returns.
        /// </summary>
        public bool GetPKVersionInformation(
            ref Guid versionID,
            ref string workingPath,
            Guid configuratorID,
            int configuratorVersion,
            int pkVersion,
            ref int LocalDataAccessType,
            ref int PKType,
            ref int IncrementalPKType,
            ref int CompiledDLLType,
            ref System.DateTime ReleaseDate)
        {
            var serverVersion = 1;
            if (!ApplicationVersioning.ServerVersionMapping.TryGetValue("AutoloaderServices", out serverVersion)) serverVersion = 1;

            // With versioning disabled the server is assumed new enough for the newer request.
            if (ApplicationVersioning.Enabled && serverVersion < 3)
            {
                var PKDLLListXML = new PKDLLInfoList();
                var dependencies = new PKDependencyList();
                var ignoreme = "";
                return GetConfiguratorVersionID(ref versionID, ref workingPath, configuratorID, configuratorVersion, pkVersion, ref LocalDataAccessType, ref PKType, ref IncrementalPKType, ref PKDLLListXML, ref ignoreme, ref CompiledDLLType, ref dependencies, ref ReleaseDate);
            }

            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if (!IsSessionIdValid())
            {
                return false;
            }

            string VersionXML = "";
            var cnvt = new Shared.GetPKVersionInformationInputParams { ConfiguratorID = configuratorID, PKVersion = pkVersion, ConfiguratorVersion = configuratorVersion };
            var parameters = string.Empty;

            if (m_oDataAccessModule.GetPKVersionInformation(cnvt.GetSerialization(), ref parameters, UpdateServer, SessionID) == AutoloaderReturnCode.Success)
            {
                var vers = new ZALDETIA.AutoloaderLib.Shared.GetPKVersionInformationOutputParams();
                vers.LoadSerialization(parameters);
                VersionXML = vers.PKVersionXML;
                // An empty PKVersionXML leaves every ref argument unchanged, yet the method still
                // returns true.
                if (!string.IsNullOrEmpty(VersionXML))
                {
                    ParseVersionsXML(VersionXML, ref versionID, ref workingPath, ref LocalDataAccessType, ref PKType, ref IncrementalPKType, ref configuratorID, ref configuratorVersion, ref pkVersion, ref CompiledDLLType, ref ReleaseDate);
                }
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest product knowledge version from server " + UpdateServer, "AutoloaderLib.GetPKVersionInformation", true);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Returns PK DLLs
        /// </summary>
        /// <param name="configuratorID">client configurator id</param>
        /// <param name="pkVersion">client PK version</param>
        /// <returns>The list of current DLLs as XML</returns>
        public string GetPKDLLList(Guid configuratorID, int pkVersion, int ConfiguratorVersion)
        {
            string PKDLLListXML = string.Empty;

            var serverVersion = 1;
            if (!ApplicationVersioning.ServerVersionMapping.TryGetValue("AutoloaderServices", out serverVersion)) serverVersion = 1;

            // Servers below version 3 get the combined request. Only its DLL list XML is kept
            // here; the other results are discarded, and its success or failure is not checked.
            if (ApplicationVersioning.Enabled && serverVersion < 3)
            {
                var VersionID = Guid.Empty;
                string WorkingPath = "";
                int LocalDataAccessType = 0;
                int PKType = 0;
                int IncrementalPKType = 0;
                PKDLLInfoList pkDLLInfo = new PKDLLInfoList();
                int CompiledDLLType = 0;
                PKDependencyList PKDependencies = new PKDependencyList();
                System.DateTime ReleaseDate = DateTime.MinValue;
                GetConfiguratorVersionID(ref VersionID, ref WorkingPath, configuratorID, ConfiguratorVersion, pkVersion, ref LocalDataAccessType, ref PKType, ref IncrementalPKType, ref pkDLLInfo, ref PKDLLListXML, ref CompiledDLLType, ref PKDependencies, ref ReleaseDate);
                return PKDLLListXML;
            }
            else
            {
                if (m_oDataAccessModule == null)
                {
                    InitDataAccessModule();
                }

                if (!IsSessionIdValid())
                {
                    // An invalid session gives an empty string, the same as a failed request, so
                    // callers cannot tell the two apart.
                    return String.Empty;
                }

                var cnvt = new Shared.GetPKDLLListInputParams { ConfiguratorID = configuratorID, PKVersion = pkVersion };
                var params1 = string.Empty;

                var useCompression9supported = !ApplicationVersioning.Enabled || serverVersion >= 9;

                if (m_oDataAccessModule.GetPKDLLList2(cnvt.GetSerialization(), ref params1, UpdateServer, SessionID, useCompression9supported) == AutoloaderReturnCode.Success)
                {
                    var dll = new ZALDETIA.AutoloaderLib.Shared.GetPKDLLListOutputParams();
                    dll.LoadSerialization(params1);
                    PKDLLListXML = dll.PKDLLList;
                    if (PKDLLListXML != null && PKDLLListXML.Length > 0)
                    {
                        // Decompression runs only on a non-empty list, so a null or empty value
                        // from the server is returned as it came.
                        PKDLLListXML = DecompressData(PKDLLListXML);
                    }
                }
                else
                {
                    oLogUtil.PostMessage("Failed to get product knowledge DLL list from server " + UpdateServer, "AutoloaderLib.GetPKDLLList", true);
                }

                return PKDLLListXML;
            }
        }

        /// <summary>
        /// Reads the document element's direct children by name and overwrites the matching ref
        /// argument for each one present; missing elements leave their arguments untouched.
        /// Integers use int.Parse in the current culture. The release date must match yyyy-MM-dd
        /// HH:mm:ss exactly in the invariant culture. Any malformed value throws.
        /// </summary>
        private void ParseVersionsXML(
            string VersionXML,
            ref Guid versionID,
            ref string workingPath,
            ref int LocalDataAccessType,
            ref int PKType,
            ref int IncrementalPKType,
            ref Guid ConfiguratorID,
            ref int ConfiguratorVersion,
            ref int PKVersion,
            ref int CompiledDLLType,
            ref System.DateTime ReleaseDate)
        {
            System.Xml.XmlDocument objXmldom;
            System.Xml.XmlNode objXmlNode;

            objXmldom = new System.Xml.XmlDocument();
            // Clearing the resolver stops the loader from fetching external DTDs or entities
            // referenced in the server's XML.
            objXmldom.XmlResolver = null;
            objXmldom.LoadXml(VersionXML);
            objXmlNode = objXmldom.DocumentElement.SelectSingleNode("ConfiguratorID");
            if (objXmlNode != null)
            {
                ConfiguratorID = new Guid(objXmlNode.InnerText);
            }
            objXmlNode = objXmldom.DocumentElement.SelectSingleNode("VersionID");
            if (objXmlNode != null)
            {
                versionID = new Guid(objXmlNode.InnerText);
            }
            objXmlNode = objXmldom.DocumentElement.SelectSingleNode("WorkingPath");
            if (objXmlNode != null)
            {
                workingPath = objXmlNode.InnerText;
            }
            objXmlNode = objXmldom.DocumentElement.SelectSingleNode("LocalDataAccessType");
            if (objXmlNode != null)
            {
                LocalDataAccessType = int.Parse(objXmlNode.InnerText);
            }
            objXmlNode = objXmldom.DocumentElement.SelectSingleNode("PKType");
            if (objXmlNode != null)
            {
                PKType = int.Parse(objXmlNode.InnerText);
            }
            objXmlNode = objXmldom.DocumentElement.SelectSingleNode("IncrementalPKType");
            if (objXmlNode != null)
            {
                IncrementalPKType = int.Parse(objXmlNode.InnerText);
            }
            objXmlNode = objXmldom.DocumentElement.SelectSingleNode("CompiledDLLType");
            if (objXmlNode != null)
            {
                CompiledDLLType = int.Parse(objXmlNode.InnerText);
            }
            objXmlNode = objXmldom.DocumentElement.SelectSingleNode("ConfiguratorVersion");
            if (objXmlNode != null)
            {
                ConfiguratorVersion = int.Parse(objXmlNode.InnerText);
            }
            objXmlNode = objXmldom.DocumentElement.SelectSingleNode("PKVersion");
            if (objXmlNode != null)
            {
                PKVersion = int.Parse(objXmlNode.InnerText);
            }
            objXmlNode = objXmldom.DocumentElement.SelectSingleNode("ReleaseDate");
            if (objXmlNode != null)
            {
                ReleaseDate = System.DateTime.ParseExact(objXmlNode.InnerText, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
            }

        }
        #endregion

        #region Perform Paradigm Plus Database Processing
        /// <summary>
        /// With no brands it runs a single pass with an empty brand name and zero IDs. Otherwise it
        /// runs one pass per brand version returned by GetAccessibleBrandVersions, which is given
        /// the restriction flag and missing brands. It stops at the first failing pass and returns
        /// false. If no brand versions come back, the loop does nothing and the result stays true.
        /// </summary>
        public bool PerformParadigmPlusLocalDatabaseProcessing(int PKVersion, string WorkingPath, BrandVersionList lBrands, bool RestrictByMissingBrands, IEnumerable<int> MissingBrands, System.DateTime ReleaseDate)
        {
            bool success = true;
            if (lBrands == null || lBrands.Count == 0)
            {
                success = PerformParadigmPlusLocalDatabaseProcessing(PKVersion, WorkingPath, string.Empty, 0, 0, 0, ReleaseDate);
            }
            else
            {
                foreach (BrandVersion bv in GetAccessibleBrandVersions(lBrands, RestrictByMissingBrands, MissingBrands))
                {
                    // if all or part of the process failes (set false), stop attempting remaining database processing
                    success = PerformParadigmPlusLocalDatabaseProcessing(PKVersion, WorkingPath, bv.BrandName, bv.BrandID, bv.SourcePKVersion, bv.BrandPKVersion, ReleaseDate);
                    if (!success) break;
                }
            }
            return success;
        }
        #endregion

    }
}
