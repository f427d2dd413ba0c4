using System;
using System.IO;
using System.Diagnostics;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Threading;
using System.Drawing.Printing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Lifetime;
using System.Security.Principal;
using System.Reflection;
using System.Linq;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.TerminalServer;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.Contacts;
using ZALDETIA.CustomUIFramework.Events;
using WeltaRia.ClientApplication.CustomUI;
using WeltaRia.Log;
using WeltaRia.ProgrammingPoints;
using WeltaRia.SpecialOrder;
using WeltaRia.ThreadManager;
using WeltaRia.WebCommon;
using WeltaRia.UI;
using WeltaRia.CenterpointResources;

using TenTec.Windows.iGridLib;

namespace WeltaRia.ClientApplication
{
    /// <summary>
    /// Summary description for Form1.
    /// </summary>
    public partial class Form1 : System.Windows.Forms.Form
    {
        private void AppObject_NewCatalogVersion(List<CatalogVersion> versions, bool newVersionReleased, bool canNotInstalled, bool newProductFilterVersionReleased)
        {
            // The catalog notice shares the panel with the application version notice. It is
            // skipped once a new application version is flagged, so it never overwrites that
            // message.
            if (!AppObject.NewApplicationVersion && AppObject.AppConfig.UseCatalogVersionUpdate)
            {
                string strStatusBarMessage = string.Empty;

                // With filtering rules enabled, only the flags decide the message. Otherwise any
                // non-empty versions list shows the notice, and null or empty shows nothing.
                if (AppObject.DataAccess.CatalogVersionFilteringRulesEnabled)
                {
                    if (newVersionReleased)
                    {
                        if (canNotInstalled)
                        {
                            strStatusBarMessage = CenterpointResources.Strings.ANewCatalogVersionHasBeenReleasedCannotBeInstalled;
                        }
                        else if (!string.IsNullOrEmpty(AppObject.AppConfig.NewCatalogVersionReleasedRedBandMessage))
                        {
                            strStatusBarMessage = AppObject.AppConfig.NewCatalogVersionReleasedRedBandMessage;
                        }
                        else
                        {
                            strStatusBarMessage = CenterpointResources.Strings.ANewCatalogVersionHasBeenReleasedUntilTheApplicationIsRestartedFunctionalityWillBeLimited;
                        }
                    }
                    else
                    {
                        // An empty message hides the panel label unless the product filter check
                        // below fills it.
                        strStatusBarMessage = string.Empty;
                    }
                }
                else
                {
                    if (versions != null && versions.Count > 0)
                    {
                        if (!string.IsNullOrEmpty(AppObject.AppConfig.NewCatalogVersionReleasedRedBandMessage))
                        {
                            strStatusBarMessage = AppObject.AppConfig.NewCatalogVersionReleasedRedBandMessage;
                        }
                        else
                        {
                            strStatusBarMessage = CenterpointResources.Strings.ANewCatalogVersionHasBeenReleasedUntilTheApplicationIsRestartedFunctionalityWillBeLimited;
                        }
                    }
                }
                // Check a potential new product filter version, if there is no other new available catalog version notification message
                if (string.IsNullOrEmpty(strStatusBarMessage) && newProductFilterVersionReleased)
                {
                    // A configured red band message takes precedence over the built-in text in
                    // every branch.
                    if (!string.IsNullOrEmpty(AppObject.AppConfig.NewCatalogVersionReleasedRedBandMessage))
                    {
                        strStatusBarMessage = AppObject.AppConfig.NewCatalogVersionReleasedRedBandMessage;
                    }
                    else
                    {
                        strStatusBarMessage = CenterpointResources.Strings.NewVersionCentralizeProductFilteringRuleReleased;
                    }
                }
                // Invoke runs the label update on the thread that owns the form's handle and
                // blocks until it finishes.
                UpdateStatusPanelDelegate uspd = new UpdateStatusPanelDelegate(UpdateApplicationVersionPanel);
                object[] old = new object[1];
                old[0] = strStatusBarMessage;
                Invoke(uspd, old);
            }
        }

        private void AppObject_NewApplicationVersion(FENMEROApplicationVersionDifferences versions)
        {
            string strStatusBarMessage = string.Empty;

            if (versions != null && versions.Count > 0)
            {
                // In a terminal session a restart is not enough, so the message asks for the
                // administrator's update instead.
                if(TerminalServer.IsTerminalSession())
                    strStatusBarMessage = CenterpointResources.Strings.ANewApplicationVersionHasBeenReleasedUntilYourAdministratorUpdatesTheApplicationFunctionalityWillBeLimited;
                else
                    strStatusBarMessage = CenterpointResources.Strings.ANewApplicationVersionHasBeenReleasedUntilTheApplicationIsRestartedFunctionalityWillBeLimited;
            }

            // The panel is always updated, so an empty or null versions list clears any earlier
            // notice.
            UpdateStatusPanelDelegate uspd = new UpdateStatusPanelDelegate(UpdateApplicationVersionPanel);
            object[] old = new object[1];
            old[0] = strStatusBarMessage;
            Invoke(uspd, old);
            
            // Menus are locked when versions is null as well as when it has entries. An empty list
            // leaves them as they are.
            if (AppObject.ApplicationDisabled)
            {
                if (versions == null || versions.Count > 0)
                {
                    ToggleMenuItemsForNewAppVersion(false);
                }
            }
        }

        private void ToggleMenuItemsForNewAppVersion(bool enable)
        {
            if (mnuTools != null)
            {
                mnuTools.Enabled = enable;
            }

            if (mnuSearch != null)
            {
                mnuSearch.Enabled = enable;
            }

            if (mnuFile != null)
            {
                foreach (ToolStripItem mnuItem in mnuFile.DropDownItems)
                {
                    // Exit stays enabled so the user can always close a disabled application.
                    if (!mnuItem.Equals(mnuExit))
                    {
                        mnuItem.Enabled = enable;
                    }
                }
            }
        }

        private void shippingAddressChanged(string shname, clsQuotation oQuote)
        {
            // Exceptions from the title bar update are swallowed, so the raiser of this event
            // never sees them.
            try
            {
                m_sShippingName = shname;

                Form_UpdateQuoteTitleBar(oQuote);
            }
            catch
            {
            }
        }

        // This method is referenced in the toolstrip status panel setups
        private void UpdateMessageCountStatusPanel(string Text)
        {
            toolStripStatusLabelMessageCount.Text = Text;
        }

        // This method is referenced in the toolstrip status panel setups
        private void UpdateApplicationVersionPanel(string text)
        {
            toolStripStatusLabelApplicationUpdate.Text = text;
            // Empty text hides the label instead of showing a blank slot.
            toolStripStatusLabelApplicationUpdate.Visible = !string.IsNullOrEmpty(text);
        }

        /// <summary>
        /// Update the UI to reflect any changes in the application's connection to the support site.
        /// </summary>
        /// <param name="text">The text that will be displayed in the toolstrip label.</param>
        private void UpdateSupportSessionPanel(string text)
        {
            toolStripStatusLabelSupportSession.Text = text;
            // Empty text hides the label instead of showing a blank slot.
            toolStripStatusLabelSupportSession.Visible = !string.IsNullOrEmpty(text);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing)
                {
                    SaveApplicationClosingPerformanceData(); // performance stat
                    // Handlers are detached before the monitors stop, so a late notice cannot call
                    // Invoke on a form that is being torn down.
                    AppObject.NetworkStatusChanged -= AppObject_NetworkStatusChanged;
                    AppObject.NewCatalogVersionFound -= AppObject_NewCatalogVersion;
                    AppObject.NewApplicationVersionFound -= AppObject_NewApplicationVersion;
                    AppObject.FireAcquireDirtyQuoteData -= AppObject_FireAcquireDirtyQuoteData;
                    AppObject.StopNetworkMonitor();
                    AppObject.StopCatalogMonitor();
                    AppObject.StopApplicationMonitor();
                    AppObject.StopLocalSynchronizationMonitor();
                    if (m_oPreLoadDisplayQuote != null && m_oPreLoadDisplayQuote.IsAlive)
                    {
                        try
                        {
                            m_oPreLoadDisplayQuote.Abort();
                        }
                        catch
                        {
                            // if there is a problem on abort we need to let the user close the application
                        }
                        // The reference is cleared even if Abort threw, so this step is not
                        // retried.
                        m_oPreLoadDisplayQuote = null;
                    }
                    if (AppObject != null)
                    {
                        // The current view, with its sorting, goes into the preferences saved below.
                        projectControl1.SaveCurrentViewSettings(true);

                        AppObject.User.ApplicationPreferences.Save();
                    }

                    try
                    {
                        // The render tier file is written only when the directory already exists,
                        // and any I/O failure is ignored.
                        if (Directory.Exists(sAppPath + "\\BaseCampFiles"))
                        {
                            // RenderCapability.Tier keeps the rendering tier in its high-order
                            // word. For example, 0x00020000 shifted right by 16 gives tier 2.
                            int iTier = System.Windows.Media.RenderCapability.Tier >> 16;
                            File.WriteAllText(sAppPath + "\\BaseCampFiles\\WPFRenderTier.txt", iTier.ToString());
                        }
                    }
                    catch
                    {
                    }

                    if (m_oDealerCallbackChannel != null)
                        m_oDealerCallbackChannel.Dispose();

                    if (m_oVendorHost != null)
                    {
                        DestoryVendorHostObject();
                    }

                    // should only execute this logic if connected to the data share in dealer system mode
                    if (!AppObject.VendorMode && AppObject.AppConfig.DealerSystem)
                    {
                        // This runs only in dealer system mode and never in vendor mode.
                        DisposeVendorList(AppObject);
                    }
                    if (th != null)
                    {
                        // In retail mode, disposal of th runs on a pool thread and may still be
                        // running after this method returns. The argument array is ignored by
                        // ThreadDispose.
                        if (AppObject.AppConfig.RunInRetailMode)
                        {
                            // if running in a retail mode we want to dispose in background thread to try and speed up the screen
                            ThreadPool.QueueUserWorkItem(new WaitCallback(this.ThreadDispose), new object[1]);                             
                        }
                        else
                            th.Dispose();
                    }

                    if (AppObject != null && AppObject.AppConfig != null && AppObject.AppConfig.EnableConfiguratorDiscreteOperationPerformanceExport)
                    {
                        // There is one source file per user per day, named with month, day and
                        // four-digit year and no separators. Only today's file is exported.
                        string fileNameWithDate = $"{sAppPath}\\BaseCampFiles\\{AppObject.User.UserID}\\ConfiguratorPerformanceDataForExport_" + DateTime.Now.ToString("MMddyyyy", CultureInfo.InvariantCulture);
                        // Any failure in the export is written to PerformanceExport.log and does
                        // not stop the close. The source file is deleted only after the CSV is
                        // written, so a failed export leaves the data in place for the next close.
                        try
                        {
                            if (File.Exists(fileNameWithDate))
                            {
                                ConfiguratorPerformanceData oLocalPerformanceData = new ConfiguratorPerformanceData();
                                oLocalPerformanceData.LoadFromFile(fileNameWithDate);
                                // sort  by Session + operation, as this is what's exported and will be used to create indices
                                Dictionary<Guid, DateTime> sessionStarts = oLocalPerformanceData.TimedInfo.GroupBy(t => t.ConfiguratorSessionID).ToDictionary(g => g.Key, g => g.Min(t => t.CreationTime));
                                oLocalPerformanceData.TimedInfo.Sort((TimedInfo a, TimedInfo b) =>
                                    {
                                        // Rows of one configurator session are ordered by
                                        // Operation. Across sessions, the session whose first row
                                        // was created earlier comes first; otherwise the order
                                        // falls back to comparing session IDs. This keeps all rows
                                        // of a session together, which the numbering loop below
                                        // relies on.
                                        int creationTimeCompare = sessionStarts[a.ConfiguratorSessionID].CompareTo(sessionStarts[b.ConfiguratorSessionID]);
                                        int ConfiguratorSessionIDcompare = a.ConfiguratorSessionID.CompareTo(b.ConfiguratorSessionID);
                                        if (ConfiguratorSessionIDcompare == 0)
                                            return a.Operation.CompareTo(b.Operation); //sort by Operation in case 2+ ops have the same time
                                        else if (creationTimeCompare != 0)
                                            return creationTimeCompare;
                                        return ConfiguratorSessionIDcompare;
                                    });
                                StreamWriter sw = null;
                                int iCurrentSessionNumber = 0;
                                int iCurrentOpNumber = 1;
                                Guid gCurrentSessionID = Guid.Empty;                                
                                string sDescription = string.Empty;
                                TimedInfoOperation oCurrentOp = TimedInfoOperation.None;
                                // The relative path resolves against the current working
                                // directory. A previous export is copied to a name stamped with
                                // today's date, overwriting a same-day copy, and then deleted, so
                                // the appending writer below always starts an empty file.
                                if (File.Exists("ConfigurationPerformanceData.csv"))
                                {
                                    File.Copy("ConfigurationPerformanceData.csv", "ConfigurationPerformanceData " + DateTime.Now.ToString("MMddyyyy", CultureInfo.InvariantCulture) + ".csv", true);
                                    File.Delete("ConfigurationPerformanceData.csv");
                                }
                                sw = new StreamWriter("ConfigurationPerformanceData.csv", true);
                                sw.WriteLine("Configurator Session, Operation Attempt per Session, Operation Type, Duration, Brand, Identifier, Date");
                                for (int j = 0; j < oLocalPerformanceData.TimedInfo.Count; j++)
                                {
                                    TimedInfo tiCurrent = oLocalPerformanceData.TimedInfo[j];
                                    // Session number currently has no meaning/order/timestamp. Normalizing so there are no 2 numbers for the same session.
                                    // It's not important for Analysis because each will count the # of Ops by
                                    // WOE session and also the all sessions for the day. An incorrect order could potentially order incorrectly in the excel.
                                    // Adding a timespan to these calculations would take a lot of extra time currently
                                    // and with no great benefit now, so save for later if needed.
                                    if (gCurrentSessionID != tiCurrent.ConfiguratorSessionID)
                                    {
                                        gCurrentSessionID = tiCurrent.ConfiguratorSessionID;
                                        // Sessions are numbered 1, 2, 3 in the order they first
                                        // appear after sorting, so the CSV never shows a Guid.
                                        iCurrentSessionNumber++;
                                        // Currently you have no guarantee which of
                                        // the ops of a session that has a description has it at all (or if so, the identifier too)
                                        TimedInfo oDescendant = oLocalPerformanceData.TimedInfo.Find(a => a.ConfiguratorSessionID == gCurrentSessionID && a.Description != null
                                            && a.Description.Length > 0);
                                        if (oDescendant != null)
                                        {
                                            sDescription = oDescendant.Description;
                                        }
                                        else
                                        {
                                            // Not all sessions have descriptions because we currently dont track all ops that create a session.
                                            // These would be ops done before the op that triggers creating a  config. session - eg like getting data from external systems or SE/MA.
                                            // sets to empty when there is no description found, so desceding sessions do not inherit ancestor values
                                            sDescription = string.Empty;
                                        }
                                    }
                                    // The per-operation counter restarts whenever the operation
                                    // type differs from the previous row, not when the session
                                    // changes. For a run of A, A, B, A it writes 1, 2, 1, 1, and a
                                    // new session starting with the same type as the last row
                                    // keeps counting.
                                    if (oCurrentOp != tiCurrent.Operation)
                                    {
                                        oCurrentOp = tiCurrent.Operation;
                                        iCurrentOpNumber = 1;
                                    }
                                    sw.Write(iCurrentSessionNumber.ToString() + ",");
                                    sw.Write(iCurrentOpNumber++.ToString() + ",");
                                    sw.Write(tiCurrent.Operation.ToString() + ",");
                                    sw.Write(tiCurrent.Duration.ToString() + ",");
                                    sw.Write(sDescription + ",");
                                    // ToShortDateString follows the current culture, so the date
                                    // format in the CSV depends on the machine's settings.
                                    sw.Write(tiCurrent.CreationTime.Date.ToShortDateString());
                                    sw.WriteLine();
                                }
                                // Close and Dispose run only on success. An exception while
                                // writing skips them and goes to the catch below.
                                sw.Flush();
                                sw.Close();
                                sw.Dispose();
                                // clean up it's done
                                if (File.Exists(fileNameWithDate))
                                {
                                    try
                                    {
                                        File.Delete(fileNameWithDate);
                                    }
                                    catch
                                    {
                                    }
                                }
                            }
                        }
                        catch (Exception exc)
                        {
                            LogUtility oLogUtility = new LogUtility(sAppPath, "PerformanceExport.log", false);
                            oLogUtility.PostMessage(exc);
                        }
                    }

                    if (AppObject != null)
                    {
                        AppObject.User.ApplicationPreferences.FormMainCoordinates = new System.Drawing.Rectangle(Left, Top, Width, Height);
                        AppObject.User.ApplicationPreferences.FormMainWindowState = WindowState;
                        if (splitter1.Visible)
                            AppObject.User.ApplicationPreferences.ProjectControlSplitterPosition = splitter1.SplitPosition;
                        if (scProjectAndContact != null && scProjectAndContact.Panel2.Enabled)
                            AppObject.User.ApplicationPreferences.ContactSplitterPosition = scProjectAndContact.SplitterDistance;

                        // Keep this order, because SaveUserProjects is passed ProjectsXML only
                        // after SaveProjects has run.
                        AppObject.User.ApplicationPreferences.SaveProjects();
                        AppObject.LocalDataAccess.SaveUserProjects(AppObject.User.ApplicationPreferences.ProjectsXML);

                        AppObject.User.ApplicationPreferences.Save();

                        if (TerminalServer.IsTerminalSession())
                        {
                            string dirPath = $"{sAppPath}\\PKAccess";
                            if (!Directory.Exists(dirPath))
                            {
                                try
                                {
                                    Directory.CreateDirectory(dirPath);
                                }
                                catch
                                {
                                }
                            }
                            if (Directory.Exists(dirPath))
                            {
                                // A new Guid names each file, so concurrent terminal sessions
                                // never write to the same file. If the directory could not be
                                // created, this step is skipped without error.
                                AppObject.LocalDataAccess.WritePKVersionLastAccessFile($"{dirPath}\\{Guid.NewGuid()}.dat");
                            }
                        }

                        // Temp files that cannot be deleted are left behind without error.
                        foreach (string sTempFile in m_oTempFiles)
                        {
                            try
                            {
                                if (File.Exists(sTempFile))
                                    File.Delete(sTempFile);
                            }
                            catch
                            {
                                // could not delete the temp file so ignore nad let GC take care of it later
                            }
                        }

                        // AppObject is disposed only after every preference, project and
                        // access-file write that goes through it has finished.
                        AppObject.Dispose();


                    }
                    if (this.m_oQuoteControl != null)
                        m_oQuoteControl.Dispose();

                    // unsubscribe from custom UI framework events
                    if ((m_oCreateAltEventToken != null) && (m_oProgrammingPoints != null))
                    {
                        var fw = m_oProgrammingPoints.GetCustomUIFrameworkInstance();
                        if (fw != null)
                        {
                            fw.GlobalEventAggregator.GetEvent<CreateAlternateFromCustomRegionEvent>().Unsubscribe(m_oCreateAltEventToken);
                        }
                    }

                    if ((m_oCopyQuoteEventToken != null) && (m_oProgrammingPoints != null))
                    {
                        var fw = m_oProgrammingPoints.GetCustomUIFrameworkInstance();
                        if (fw != null)
                        {
                            fw.GlobalEventAggregator.GetEvent<CopyQuoteFromCustomRegionEvent>().Unsubscribe(m_oCopyQuoteEventToken);
                        }
                    }

                    if ((m_oSuggestionTriggeredActionEventToken != null) && (m_oProgrammingPoints != null))
                    {
                        var fw = m_oProgrammingPoints.GetCustomUIFrameworkInstance();
                        if (fw != null)
                        {
                            fw.GlobalEventAggregator.GetEvent<SuggestionTriggeredActionFromCustomRegionEvent>().Unsubscribe(m_oSuggestionTriggeredActionEventToken);
                        }
                    }

                    // The refresh token is removed from both the programming points aggregator and
                    // the framework aggregator. The other tokens are removed from the framework
                    // aggregator only.
                    if ((m_oRefreshQuoteDisplayEventToken != null) && (m_oProgrammingPoints != null))
                    {
                        // unsubscribe all global events subscribed to in the AProgrammingPoints object.
                        m_oProgrammingPoints.GlobalEventAggregator.GetEvent<RefreshQuoteDisplayFromCustomRegionEvent>().Unsubscribe(m_oRefreshQuoteDisplayEventToken);

                        // Also attempt to unsubscribe from the framework's event aggregator as well because this is the place that we know that form1 is going away.
                        var fw = m_oProgrammingPoints.GetCustomUIFrameworkInstance();
                        if (fw != null)
                        {
                            fw.GlobalEventAggregator.GetEvent<RefreshQuoteDisplayFromCustomRegionEvent>().Unsubscribe(m_oRefreshQuoteDisplayEventToken);
                        }
                    }

                    if ((m_oPrintQuoteEventToken != null) && (m_oProgrammingPoints != null))
                    {
                        var fw = m_oProgrammingPoints.GetCustomUIFrameworkInstance();
                        if (fw != null)
                        {
                            fw.GlobalEventAggregator.GetEvent<PrintQuoteFromCustomRegionEvent>().Unsubscribe(m_oPrintQuoteEventToken);
                        }
                    }

                    if ((m_oSaveAsQuoteEventToken != null) && (m_oProgrammingPoints != null))
                    {
                        var fw = m_oProgrammingPoints.GetCustomUIFrameworkInstance();
                        if (fw != null)
                        {
                            fw.GlobalEventAggregator.GetEvent<SaveAsQuoteFromCustomRegionEvent>().Unsubscribe(m_oSaveAsQuoteEventToken);
                        }
                    }
                }
                // An exception anywhere above skips base.Dispose and is only logged to Error.log,
                // never thrown out of Dispose.
                base.Dispose(disposing);
            }
            catch (Exception exc)
            {
                LogUtility oLogUtility = new LogUtility(this.sAppPath, "Error.log", false);
                oLogUtility.PostMessage(exc.Message, exc.Source, exc.StackTrace);
            }
        }

        void ThreadDispose(object arguments)
        {
            th.Dispose();
        }
        /// <summary>
        /// Checks to see if a process is already running under the unique image name
        /// </summary>
        /// <returns></returns>
        public static Process RunningInstance()
        {
            // Returns the first other process with the same process name, or null when none is
            // found.
            Process current = Process.GetCurrentProcess( );
            Process[ ] processes = Process.GetProcessesByName( current.ProcessName );

            //Loop through the running processes in with the same name 
            foreach(Process process in processes)
            {
                //Ignore the current process 
                if(process.Id != current.Id)
                {
                    //Make sure that the process is running from the exe file. 
                    if(Assembly.GetExecutingAssembly() 
                        .Location.Replace("/", "\\") == current.MainModule.FileName)
                    {
                        //Return the other process instance.  
                        return process; 
                    }
                } 
            }
            //No other instance was found, return null.  
            return null; 
        }
    }
}
