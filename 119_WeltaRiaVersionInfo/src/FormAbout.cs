/*
 * Fills an about dialog with the application version, the installed configurators and their
 * versions, the machine ID, the current process ID, a reports or standard PK version and,
 * optionally, a database version and a logo. Callers construct the form and then call one of the
 * public Initialize methods before showing it. Both public methods funnel into the private
 * overload, which fills every label. That overload draws on a version file, the app object's local
 * data access and, in the PK tools path only, the UpgraderInfo table over a SQL connection.
 * Several lookups sit in try blocks, so a failure shows a stock error text rather than aborting
 * the dialog.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.TerminalServer;
using ZALDETIA.ApplicationObject;
using ZALDETIA.LocalDataAccess;
using WeltaRia.VersionInfo.resources;

namespace WeltaRia.VersionInfo
{
    public partial class FormAbout : Form
    {
        /// <summary>
        /// The help file and topic below are opened from the help button or F1. The DLL name is
        /// compared case-insensitively while listing configurators, so that one configurator can be
        /// hidden from non-manufacturers.
        /// </summary>
        const string HELP_FILE_NAME = "CenterPoint.chm";
        const string HELP_FILE_TOPIC = "CenterPoint/The_Help_Menu/About.htm";
        const string CUSTOM_LINE_ITEM_DLL = "LineItemConfigurator.dll";

        HelpProvider hpHelpProvider;
        /// <summary>
        /// Holds the latest version per configurator type. Only the Catalog entry is ever read, by
        /// GetCatalogPKVersion, and the list itself may be null.
        /// </summary>
        ConfiguratorLatestVersionList m_oConfigLatestVersionList = null;
        ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObj = null;
        private String m_sAppPath;
        /// <summary>
        /// Derived from m_sAppPath by SetApplicationPaths. The logo file is looked up in this
        /// folder.
        /// </summary>
        private String m_sImageFolder;
        private bool m_bIsManufacturer = false;
        private ConfiguratorStructList m_alConfigurators;

        public FormAbout()
        {
            InitializeComponent();

            //initialize help provider
            hpHelpProvider = new HelpProvider();
            // The help button only appears on a form without maximize and minimize boxes, and the
            // designer turns both off.
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // instantiate object - none retrieved in this case
            m_alConfigurators = new ConfiguratorStructList();

            // Paths start from the working directory. Initialize may replace them with a debug
            // path from the app config, so the logo is looked up under whichever path was set
            // last.
            SetApplicationPaths(Directory.GetCurrentDirectory());
        }

        /// <summary>
        /// Initialize as done in ParadigmPlusTools, a program that knows virtually nothing 
        /// about the details of the CenterPoint software.
        /// </summary>
        /// <param name="ParadigmPlusConnStr"></param>
        /// <param name="ApplicationName"></param>
        /// <param name="HelpLogoFile"></param>
        public void InitializeForPKTools(string ParadigmPlusConnStr, string ApplicationName, string HelpLogoFile)
        {
            // PK tools have no app object or configurator data. The nulls therefore hide the
            // configurator panel and the machine ID, and ForPKTools makes the connection string
            // the source of the database and standard PK versions.
            Initialize(null, null, null, true, ApplicationName, HelpLogoFile, ParadigmPlusConnStr, true);
        }

        public void Initialize(ZALDETIA.ApplicationObject.clsApplicationObject appObj, ZALDETIA.CommonLibrary.ConfiguratorLatestVersionList oConfigLatestVersionList, ConfiguratorStructList alConfigurators, bool isManufacturer, String ApplicationName,
            String HelpLogoFile)
        {
            // Use other overload, but indicate that this is NOT for PK Tools
            Initialize(appObj, oConfigLatestVersionList, alConfigurators, isManufacturer, ApplicationName, HelpLogoFile, null, false);
        }

        /// <summary>
        /// Both entry points end here. The reports value is written in only one place per path:
        /// from the database block when ForPKTools is true, and otherwise later from
        /// GetReportsVersion.
        /// </summary>
        private void Initialize(ZALDETIA.ApplicationObject.clsApplicationObject appObj, ZALDETIA.CommonLibrary.ConfiguratorLatestVersionList oConfigLatestVersionList, ConfiguratorStructList alConfigurators, bool isManufacturer, String ApplicationName,
            String HelpLogoFile, string ParadigmPlusConnStr, bool ForPKTools)
        {
            m_oAppObj = appObj;
            m_bIsManufacturer = isManufacturer;

            // save passed values
            m_alConfigurators = alConfigurators;
            m_oConfigLatestVersionList = oConfigLatestVersionList;

            // see if we have a debug application path setting
            if (m_oAppObj != null && !string.IsNullOrEmpty(m_oAppObj.AppConfig.DebugAppPath))
            {
                // Overrides the working-directory paths set in the constructor, which changes
                // where the logo file is looked up.
                SetApplicationPaths(m_oAppObj.AppConfig.DebugAppPath);
            }

            // see if we have any configurators to display
            if ((m_alConfigurators == null) || (m_alConfigurators.Count < 1))
            {
                // A null or empty list hides the whole panel, caption included.
                pnlConfigurators.Visible = false;
            }
            else
            {
                // itirate the factories
                for (int i = 0; i < m_alConfigurators.Count; i++)
                {
                    // Manufacturers see every configurator. Others skip the one whose assembly
                    // name equals CUSTOM_LINE_ITEM_DLL, compared upper-cased, so a lower-case
                    // spelling is skipped too.
                    ConfiguratorStruct cs = m_alConfigurators[i];
                    // skip the Custom Line Item Configurator for a non-manufacturer
                    if (m_bIsManufacturer || cs.AssemblyName.ToUpper() != CUSTOM_LINE_ITEM_DLL.ToUpper())
                    {
                        ListViewItem item = new ListViewItem(cs.ConfiguratorName);
                        // Catalog configurators show the latest catalog version from the version
                        // list, falling back to 1, instead of the struct's own PKVersion.
                        if (cs.ConfiguratorType == (int)ConfiguratorTypes.Catalog)
                        {
                            item.SubItems.Add(GetCatalogPKVersion().ToString());
                        }
                        else
                        {
                            item.SubItems.Add(cs.PKVersion.ToString());
                        }
                        // save the configurator struct
                        item.Tag = cs;
                        // add the item
                        lvConfigurators.Items.Add(item);
                    }
                }
            }

            try
            {
                // Any exception from reading the version file shows ErrorReadingInfo instead of a
                // version.
                lblAppVersionNumber.Text = GetAppVersionInfo();
            }
            catch
            {
                lblAppVersionNumber.Text = Strings.ErrorReadingInfo;
            }

            if (m_oAppObj != null)
            {
                // The machine ID is only reachable through the app object. Without one, both the
                // value and its caption are hidden.
                labelMachineIdValue.Text = appObj.LocalDataAccess.GetMID().ToString();
            }
            else
            {
                labelMachineIdValue.Visible = false;
                labelMachineID.Visible = false;
            }

            try
            {
                if (ForPKTools)
                {
                    if (ParadigmPlusConnStr != null && ParadigmPlusConnStr.Length > 0)
                    {
                        // The connection is opened only in the PK tools path. All three scalar
                        // queries read row ID 1 of UpgraderInfo.
                        using (SqlConnection myConnection = new SqlConnection(ParadigmPlusConnStr))
                        {
                            myConnection.Open();

                            // PKT can't possibly have access the App Object. 
                            // Usually the .NET version number is found in the DisplayVersion column of the 
                            // UpgraderInfo table. But an older technique would put version number in 
                            // the ApplicationVersion column. Query the display one first, and if it is 
                            // missing use the older one.
                            string strAppVersion = null;
                            string strStandardPKVersion = null;
                            object oResult;
                            // First try DisplayVersion
                            try
                            {
                                // A failure of this first query is swallowed so that the
                                // ApplicationVersion column still gets tried. A failure in the
                                // second or third query escapes to the outer catch, which only
                                // overwrites the database version label.
                                using (SqlCommand selectCmd1 = new SqlCommand("SELECT DisplayVersion FROM UpgraderInfo WHERE ID = 1", myConnection))
                                {
                                    oResult = selectCmd1.ExecuteScalar();
                                    // A null result means no row was returned and DBNull means the
                                    // column is null. Both, like an empty string, leave the value
                                    // unset, so the fallback or InfoIsMissing applies.
                                    if (oResult != null && oResult != DBNull.Value && !string.IsNullOrEmpty(oResult.ToString()))
                                    {
                                        strAppVersion = oResult.ToString();
                                    }
                                }
                            }
                            catch
                            {
                                // swallow exception; no action needed.
                            }
                            // If results haven't been found yet, check in the (old style) Application Version
                            if (strAppVersion == null)
                            {
                                using (SqlCommand selectCmd2 = new SqlCommand("SELECT ApplicationVersion FROM UpgraderInfo WHERE ID = 1", myConnection))
                                {
                                    oResult = selectCmd2.ExecuteScalar();
                                    if (oResult != null && oResult != DBNull.Value && !string.IsNullOrEmpty(oResult.ToString()))
                                    {
                                        strAppVersion = oResult.ToString();
                                    }
                                }
                            }
                            // Execute query for PK Version which resides in a new field
                            using (SqlCommand selectCmd3 = new SqlCommand("SELECT StandardPKVersion FROM UpgraderInfo WHERE ID = 1", myConnection))
                            {
                                oResult = selectCmd3.ExecuteScalar();
                                if (oResult != null && oResult != DBNull.Value && !string.IsNullOrEmpty(oResult.ToString()))
                                {
                                    strStandardPKVersion = oResult.ToString();
                                }
                            }

                            if (!string.IsNullOrEmpty(strStandardPKVersion))
                            {
                                lblReportsValue.Text = strStandardPKVersion;
                            }
                            else
                            {
                                lblReportsValue.Text = Strings.InfoIsMissing;
                            }

                            if (!string.IsNullOrEmpty(strAppVersion))
                            {
                                lblDBVersionNumber.Text = strAppVersion;
                            }
                            else
                            {
                                lblDBVersionNumber.Text = Strings.InfoIsMissing;
                            }
                        }
                    }
                    else
                    {
                        // A null or empty connection string skips the database entirely and marks
                        // both values as unreachable.
                        lblDBVersionNumber.Text = Strings.UnableToConnect;
                        lblReportsValue.Text = Strings.UnableToConnect;
                    }
                }
                else
                {
                    // CenterPoint - the database version is not shown
                    lblDBVersion.Visible = false;
                    lblDBVersionNumber.Visible = false;
                }
            }
            catch
            {
                // Only the database version label is changed here. The reports value keeps
                // whatever it already held.
                lblDBVersionNumber.Text = Strings.ErrorReadingInfo;
            }

            try
            {
                lblClientProcessValue.Text = GetClientProcessInfo();
            }
            catch
            {
                lblClientProcessValue.Text = Strings.ErrorReadingProcess;
            }

            // In the PK tools path the value was already filled from StandardPKVersion, so only
            // the caption is swapped. Otherwise the value comes from the local data access.
            if (ForPKTools)
            {
                lblReports.Text = Strings.StandardPKVersionLabel;
            }
            else
            {
                // Get the version of CenterPointReports
                int iReportsVersion = GetReportsVersion();
                // GetReportsVersion returns -1 when there is no app object, so that case shows
                // ErrorReadingInfo.
                if (iReportsVersion >= 0)
                {
                    lblReportsValue.Text = iReportsVersion.ToString();
                }
                else
                {
                    lblReportsValue.Text = Strings.ErrorReadingInfo;
                }
            }

            // Check if we are in remote desktop session. 
            if (TerminalServer.IsTerminalSession())
            {
                // In a remote desktop session the name is formatted into a resource string that
                // marks the mode.
                lblAppName.Text = String.Format(Strings.ApplicationNameInTerminalServicesMode, ApplicationName);
            }
            else
            {
                lblAppName.Text = ApplicationName;
            }

            if (HelpLogoFile != null && HelpLogoFile.Length > 0)
            {
                // Example: image folder C:\App\Images and logo.png give C:\App\Images\logo.png. If
                // no file name was given or the file doesn't exist, pbLogo is left as the designer
                // set it.
                String fileName = m_sImageFolder + "\\" + HelpLogoFile;
                if (File.Exists(fileName))
                {
                    pbLogo.Image = Image.FromFile(fileName);
                }
            }

            // be default, we don't want to see the eula
            this.btnLicense.Visible = false;
        }

        public void EnableEULAButton()
        {
            // Must be called after Initialize, which hides this button unconditionally at its end.
            this.btnLicense.Visible = true;
        }

        /// <summary>
        /// Returns the current process ID as text, or ErrorReadingProcess if it can't be read.
        /// </summary>
        public string GetClientProcessInfo()
        {
            string retVal;
            try
            {
                // provide the client process information
                retVal = Process.GetCurrentProcess().Id.ToString();
            }
            catch
            {
                retVal = Strings.ErrorReadingProcess;
            }
            return retVal;
        }

        private string GetAppVersionInfo()
        {
            // true asks for the friendly version line. The relative file name resolves against the
            // current working directory, not m_sAppPath.
            string rv = VersionInfoLogic.GetVersionInfoFromFile("FENMERO_App.ver", true);
            return rv;
        }

        private int GetCatalogPKVersion()
        {
            // Stays 1 when there is no version list or it has no Catalog entry.
            int rv = 1;

            // read the latest version list
            if (m_oConfigLatestVersionList != null && m_oConfigLatestVersionList.ContainsKey(ConfiguratorTypes.Catalog))
            {
                rv = (int)m_oConfigLatestVersionList[ConfiguratorTypes.Catalog];
            }

            return rv;
        }

        // Get the reports version, or -1 if it can't be read
        private int GetReportsVersion()
        {
            int rv = -1;
            if (m_oAppObj != null)
            {
                // -1 is kept whenever there is no app object.
                rv = m_oAppObj.LocalDataAccess.GetReportsVersion();
            }
            return rv;
        }

        private void SetApplicationPaths(String appPath)
        {
            m_sAppPath = appPath;
            // Example: C:\App becomes C:\App\Images.
            m_sImageFolder = m_sAppPath + "\\Images";
        }

        private void btnLicense_Click(object sender, EventArgs e)
        {
            // Shown modally with this form as owner. The using block disposes the dialog once it
            // closes.
            using (FormEULA form = new FormEULA(m_oAppObj))
            {
                form.ShowDialog(this);
            }
        }

        /// <summary>
        /// Besides the base scaling, the same factor is applied to the configurator list's column
        /// widths so they keep their proportion with the form.
        /// </summary>
        protected override void ScaleControl(SizeF factor, BoundsSpecified specified)
        {
            base.ScaleControl(factor, specified);
            UIHelper.ScaleListViewColumns(this.lvConfigurators.Columns, factor);
        }
    }
}
