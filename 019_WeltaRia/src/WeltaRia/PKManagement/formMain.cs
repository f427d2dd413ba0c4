/*
 * Lists the installed window-and-door PK versions with their size, type, release kind and last
 * access date, and lets the user delete versions or download new ones. On load the form gets the
 * configurator ID and calls LoadVersions, which builds the list and records the latest PK version.
 * The delete and download handlers change the installed set and then call LoadVersions again to
 * rebuild the list. During a delete, IsDependencyOfLatestPK reads the latest version that
 * LoadVersions stored and fills a dependency cache the first time it needs it. Each PK folder
 * caches its size in a size.xml file, so only the first measurement walks the whole folder.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Drawing;
using System.Collections.Generic;
using System.Data;
using System.Xml;
using System.Text;
using System.Reflection;
using System.Globalization;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using PKBrandDependenciesList = ZALDETIA.AutoloaderLib.PKBrandDependenciesList;
using PKBrandDependencies = ZALDETIA.AutoloaderLib.PKBrandDependencies;
using IncrementalPKTypes = ZALDETIA.AutoloaderLib.Shared.IncrementalPKTypes;
using CommonLibrary = ZALDETIA.CommonLibrary;

namespace WeltaRia.PKManagement
{
	/// <summary>
	/// Form that displays the information about the PK's in use/ceiated
	/// </summary>
	public class formMain : Form
    {
        #region Instance Variables
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/PK_Management_Form.htm";

        /// <summary>
        /// Set in formMain_Load from the window-and-door configurator type and used for the version
        /// query, the version count check during delete, and each delete request.
        /// </summary>
        private Guid m_gConfiguratorID;
        private ConfiguratorTypes m_eConfiguratorType;
        /// <summary>
        /// Base folder for every PK path built here: the folder of the executing assembly, or
        /// AppConfig.DebugAppPath when that is not empty.
        /// </summary>
        private string m_sCenterpointPath;

        /// <summary>
        /// PKVersion of the first row returned by GetConfiguratorVersions, which LoadVersions
        /// treats as the latest; 0 when no rows come back.
        /// </summary>
        private int m_iLatestPKVersion;
        /// <summary>
        /// Lazily filled cache of the latest PK's dependencies; LoadVersions and the delete handler
        /// set it to null so IsDependencyOfLatestPK fetches it again against the current latest
        /// version.
        /// </summary>
        private PKBrandDependenciesList m_lDependenciesOfLatestPK;

        private clsApplicationObject m_oAppObject;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.SaveFileDialog saveFileDialog1;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.Panel panelMain;
        private System.Windows.Forms.Splitter splitter1;
        private System.Windows.Forms.Panel panelComment;
        private System.Windows.Forms.GroupBox groupBoxComment;
        private System.Windows.Forms.Panel panelTop;
        private System.Windows.Forms.TextBox textBoxComment;
        private ToolStrip toolStripButtons;
        private ToolStripButton toolStripButtonDelete;
        private ToolStripButton toolStripButtonDownloadPK;
        private ListView listViewVersions;
        private ColumnHeader columnHeaderVersion;
        private ColumnHeader columnHeaderSize;
        private ColumnHeader columnHeaderType;
        private ColumnHeader columnHeaderReleaseType;
        private ColumnHeader columnHeaderLastUsed;
        private System.Windows.Forms.Label labelPKSize;
        private System.Windows.Forms.Label labelTotalSize;
        private System.Windows.Forms.Label labelAutoPK;
        private System.ComponentModel.Container components;
        #endregion

        #region constructors/destructors
        public formMain(Icon icon, clsApplicationObject appObject)
        {
            InitializeComponent();

            //enable help support
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;

            m_oAppObject = appObject;

            // Both the application config and the user preference must enable automated
            // management; LoadVersions checks the same pair of flags before marking dependencies
            // with "*".
            if (appObject.AppConfig.AutomatedPKManagementEnabled && appObject.User.ApplicationPreferences.AutomatedPKManagementEnabled)
            {
                labelAutoPK.Visible = true;
            }
            else
            {
                labelAutoPK.Visible = false;
            }

            m_sCenterpointPath = System.Reflection.Assembly.GetExecutingAssembly().Location;
            m_sCenterpointPath = Path.GetDirectoryName(m_sCenterpointPath);
            // A non-empty debug path replaces the assembly folder for every later path lookup.
            if (!String.IsNullOrEmpty(m_oAppObject.AppConfig.DebugAppPath))
            {
                m_sCenterpointPath = m_oAppObject.AppConfig.DebugAppPath;
            }
        }
        #endregion

        /// <summary>
        /// Stored in each ListViewItem.Tag so the handlers can read the version ID and number
        /// directly rather than parsing the item text, which may end with "*".
        /// </summary>
        private class PKVersionTag
        {
            public Guid VersionID;
            public int PKVersion;

            public PKVersionTag(Guid versionID, int pkVersion)
            {
                this.VersionID = versionID;
                this.PKVersion = pkVersion;
            }
        }

        #region override base methods
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formMain));
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.panelMain = new System.Windows.Forms.Panel();
            this.listViewVersions = new System.Windows.Forms.ListView();
            this.columnHeaderVersion = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderSize = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderType = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderReleaseType = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderLastUsed = new System.Windows.Forms.ColumnHeader();
            this.splitter1 = new System.Windows.Forms.Splitter();
            this.panelComment = new System.Windows.Forms.Panel();
            this.groupBoxComment = new System.Windows.Forms.GroupBox();
            this.textBoxComment = new System.Windows.Forms.TextBox();
            this.labelAutoPK = new System.Windows.Forms.Label();
            this.panelTop = new System.Windows.Forms.Panel();
            this.labelPKSize = new System.Windows.Forms.Label();
            this.labelTotalSize = new System.Windows.Forms.Label();
            this.toolStripButtons = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonDelete = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonDownloadPK = new System.Windows.Forms.ToolStripButton();
            this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.panel2.SuspendLayout();
            this.panel4.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelComment.SuspendLayout();
            this.groupBoxComment.SuspendLayout();
            this.panelTop.SuspendLayout();
            this.toolStripButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.panel4);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.panelMain);
            this.panel4.Controls.Add(this.splitter1);
            this.panel4.Controls.Add(this.panelComment);
            this.panel4.Controls.Add(this.panelTop);
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Name = "panel4";
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.listViewVersions);
            resources.ApplyResources(this.panelMain, "panelMain");
            this.panelMain.Name = "panelMain";
            // 
            // listViewVersions
            // 
            this.listViewVersions.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderVersion,
            this.columnHeaderSize,
            this.columnHeaderType,
            this.columnHeaderReleaseType,
            this.columnHeaderLastUsed});
            resources.ApplyResources(this.listViewVersions, "listViewVersions");
            this.listViewVersions.FullRowSelect = true;
            this.listViewVersions.HideSelection = false;
            this.listViewVersions.Name = "listViewVersions";
            this.listViewVersions.UseCompatibleStateImageBehavior = false;
            this.listViewVersions.View = System.Windows.Forms.View.Details;
            this.listViewVersions.SelectedIndexChanged += new System.EventHandler(this.listViewVersions_SelectedIndexChanged);
            // 
            // columnHeaderVersion
            // 
            resources.ApplyResources(this.columnHeaderVersion, "columnHeaderVersion");
            // 
            // columnHeaderSize
            // 
            resources.ApplyResources(this.columnHeaderSize, "columnHeaderSize");
            // 
            // columnHeaderType
            // 
            resources.ApplyResources(this.columnHeaderType, "columnHeaderType");
            // 
            // columnHeaderReleaseType
            // 
            resources.ApplyResources(this.columnHeaderReleaseType, "columnHeaderReleaseType");
            // 
            // columnHeaderLastUsed
            // 
            resources.ApplyResources(this.columnHeaderLastUsed, "columnHeaderLastUsed");
            // 
            // splitter1
            // 
            resources.ApplyResources(this.splitter1, "splitter1");
            this.splitter1.Name = "splitter1";
            this.splitter1.TabStop = false;
            // 
            // panelComment
            // 
            this.panelComment.Controls.Add(this.groupBoxComment);
            this.panelComment.Controls.Add(this.labelAutoPK);
            resources.ApplyResources(this.panelComment, "panelComment");
            this.panelComment.Name = "panelComment";
            // 
            // groupBoxComment
            // 
            this.groupBoxComment.Controls.Add(this.textBoxComment);
            resources.ApplyResources(this.groupBoxComment, "groupBoxComment");
            this.groupBoxComment.Name = "groupBoxComment";
            this.groupBoxComment.TabStop = false;
            // 
            // textBoxComment
            // 
            resources.ApplyResources(this.textBoxComment, "textBoxComment");
            this.textBoxComment.Name = "textBoxComment";
            this.textBoxComment.ReadOnly = true;
            // 
            // labelAutoPK
            // 
            resources.ApplyResources(this.labelAutoPK, "labelAutoPK");
            this.labelAutoPK.Name = "labelAutoPK";
            // 
            // panelTop
            // 
            this.panelTop.Controls.Add(this.labelPKSize);
            this.panelTop.Controls.Add(this.labelTotalSize);
            this.panelTop.Controls.Add(this.toolStripButtons);
            resources.ApplyResources(this.panelTop, "panelTop");
            this.panelTop.Name = "panelTop";
            // 
            // labelPKSize
            // 
            resources.ApplyResources(this.labelPKSize, "labelPKSize");
            this.labelPKSize.Name = "labelPKSize";
            // 
            // labelTotalSize
            // 
            resources.ApplyResources(this.labelTotalSize, "labelTotalSize");
            this.labelTotalSize.Name = "labelTotalSize";
            // 
            // toolStripButtons
            // 
            this.toolStripButtons.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonDelete,
            this.toolStripButtonDownloadPK});
            resources.ApplyResources(this.toolStripButtons, "toolStripButtons");
            this.toolStripButtons.Name = "toolStripButtons";
            // 
            // toolStripButtonDelete
            // 
            resources.ApplyResources(this.toolStripButtonDelete, "toolStripButtonDelete");
            this.toolStripButtonDelete.Name = "toolStripButtonDelete";
            this.toolStripButtonDelete.Click += new System.EventHandler(this.toolStripButtonDelete_Click);
            // 
            // toolStripButtonDownloadPK
            // 
            resources.ApplyResources(this.toolStripButtonDownloadPK, "toolStripButtonDownloadPK");
            this.toolStripButtonDownloadPK.Name = "toolStripButtonDownloadPK";
            this.toolStripButtonDownloadPK.Click += new System.EventHandler(this.toolStripButtonDownloadPK_Click);
            // 
            // saveFileDialog1
            // 
            this.saveFileDialog1.FileName = "doc1";
            // 
            // formMain
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Name = "formMain";
            this.Load += new System.EventHandler(this.formMain_Load);
            this.panel2.ResumeLayout(false);
            this.panel4.ResumeLayout(false);
            this.panelMain.ResumeLayout(false);
            this.panelComment.ResumeLayout(false);
            this.panelComment.PerformLayout();
            this.groupBoxComment.ResumeLayout(false);
            this.groupBoxComment.PerformLayout();
            this.panelTop.ResumeLayout(false);
            this.panelTop.PerformLayout();
            this.toolStripButtons.ResumeLayout(false);
            this.toolStripButtons.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

        private void formMain_Load(object sender, System.EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            // Called before LoadVersions reads each row's LastAccessed value.
            m_oAppObject.LocalDataAccess.SetAllPKLastAccessedDates();

            m_eConfiguratorType = ConfiguratorTypes.WindowAndDoor;
            // The configurator ID must be set before LoadVersions, which queries versions by it.
            m_gConfiguratorID = m_oAppObject.LocalDataAccess.GetConfiguratorID(m_eConfiguratorType);

            LoadVersions();

            Cursor.Current = Cursors.Default;

            //Cannot delete or download PKs in a terminal session using the shared application folder.
            if (m_oAppObject.AppConfig.UseSharedAppFolderForTerminalServices && CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession())
            {
                toolStripButtonDelete.Enabled = false;
                toolStripButtonDownloadPK.Enabled = false;
            }

            // The comment panel and its splitter are shown only to manufacturer users, matching
            // listViewVersions_SelectedIndexChanged, which fetches comments only for them.
            this.panelComment.Visible = m_oAppObject.User.Manufacturer;
            this.splitter1.Visible = m_oAppObject.User.Manufacturer;
        }

        /// <summary>
        /// Rebuilds the version list from the local database, one item per version row, and adds up
        /// the sizes for the total label.
        /// </summary>
        private void LoadVersions()
        {
            // Reset first, so that with no rows the latest version stays 0 and the dependency
            // cache is rebuilt against whatever version is latest now.
            m_iLatestPKVersion = 0;
            m_lDependenciesOfLatestPK = null;

            DataSet configs = m_oAppObject.LocalDataAccess.GetConfiguratorVersions(m_gConfiguratorID, true, true, true);

            //Retrieve the PKVersion of the latest quote pk installed
            if (configs.Tables[0].Rows.Count > 0)
            {
                // Takes the first row as the latest version, so this relies on the row order
                // returned by GetConfiguratorVersions.
                m_iLatestPKVersion = Convert.ToInt32(configs.Tables[0].Rows[0]["PKVersion"]);
            }

            //If automated PK management is enabled, retrieve all dependencies of the latest quote PK.
            List<int> checkVersion = null;
            // With automated management off, an empty list makes the Contains test below false for
            // every row.
            if (m_oAppObject.AppConfig.AutomatedPKManagementEnabled && m_oAppObject.User.ApplicationPreferences.AutomatedPKManagementEnabled)
            {
                checkVersion = GetAllDependencies(m_iLatestPKVersion);
            }
            else
            {
                checkVersion = new List<int>();
            }

            // BeginUpdate and EndUpdate hold off redrawing while all items are added.
            listViewVersions.BeginUpdate();
            listViewVersions.Items.Clear();

            long totalSize = 0;

            foreach (DataRow dr in configs.Tables[0].Rows)
            {
                bool isFullRelease = false;
                ListViewItem item = new ListViewItem();

                int currentPKVersion = Convert.ToInt32(dr["PKVersion"]);

                item.Text = currentPKVersion.ToString();

                // GetPKSize returns kilobytes, so totalSize is a sum of kilobyte values.
                long currentSize = GetPKSize((Guid)dr["VersionID"]);
                totalSize += currentSize;

                // The "0,0" format adds group separators and pads to at least two digits, for
                // example 1234567 gives "1,234,567" and 5 gives "05".
                item.SubItems.Add(currentSize.ToString("0,0"));            

                // A null PKType is shown as Web.
                if (dr["PKType"] != DBNull.Value)
                {
                    item.SubItems.Add(((PKTypes)(int)dr["PKType"]).ToString());
                }
                else
                {
                    item.SubItems.Add(PKTypes.Web.ToString());
                }

                if (dr["IncrementalPKType"] != DBNull.Value)
                {
                    // Full and None both display "Full", but only None (or a null value) sets
                    // isFullRelease, which the "*" marking test uses.
                    switch ((IncrementalPKTypes)(int)dr["IncrementalPKType"])
                    {
                        case IncrementalPKTypes.Full:
                            item.SubItems.Add("Full");
                            break;
                        case IncrementalPKTypes.None:
                            item.SubItems.Add("Full");
                            isFullRelease = true;
                            break;
                        case IncrementalPKTypes.Incremental:
                            item.SubItems.Add("Incremental");
                            break;
                    }
                }
                else
                {
                    isFullRelease = true;
                    item.SubItems.Add("Full");
                }

                // DateTime.MinValue stands for no known date; the later of the database date and
                // the pk_access.txt date is kept.
                DateTime lastAccessed = DateTime.MinValue;

                if (dr["LastAccessed"] != DBNull.Value)
                {
                    lastAccessed = (DateTime)dr["LastAccessed"];
                }

                DateTime fileLastAccessed = GetLastAccessedFromFileSystem(currentPKVersion, (string)dr["WorkingPath"]);

                if (fileLastAccessed > lastAccessed)
                {
                    lastAccessed = fileLastAccessed;
                }

                // The column is left blank when neither source gave a date.
                if(lastAccessed != DateTime.MinValue)
                {
                    item.SubItems.Add(lastAccessed.ToShortDateString());
                }
                else
                {
                    item.SubItems.Add("");
                }

                // A "*" marks a version in the dependency closure of the latest PK, or a non-full
                // release with no recorded dependencies while automated management is on. For
                // example, if latest 50 depends on 48, the item text becomes "48*".
                if (checkVersion.Contains(currentPKVersion) || (!isFullRelease && m_oAppObject.AppConfig.AutomatedPKManagementEnabled && m_oAppObject.User.ApplicationPreferences.AutomatedPKManagementEnabled
                    && m_oAppObject.LocalDataAccess.GetPKDependencies(0, currentPKVersion, null, false).Count == 0))
                {
                    item.Text += "*";
                }

                item.Tag = new PKVersionTag((Guid)dr["VersionID"], currentPKVersion);

                // A red background marks a version whose database file and schema.xml are both
                // missing from disk.
                if (!this.PKExists((Guid)dr["VersionID"]))
                {
                    item.BackColor = Color.Red;
                }

                listViewVersions.Items.Add(item);
            }

            labelPKSize.Text = totalSize.ToString("0,0") + " (KB)";
            this.listViewVersions.EndUpdate();
        }

        /// <summary>
        /// Starts the recursive walk with an empty list of versions already visited.
        /// </summary>
        private List<int> GetAllDependencies(int pkVersionID)
        {
            List<int> checkedVersions = new List<int>();
            return GetAllDependencies(pkVersionID, checkedVersions);
        }

        /// <summary>
        /// Get all dependencies for a given PK, including the indirect dependencies
        /// </summary>
        /// <param name="pkVersionID"></param>
        /// <returns></returns>
        private List<int> GetAllDependencies(int pkVersionID, List<int> lstCheckedVersions)
        {
            List<int> dependentPKs = new List<int>();

            PKBrandDependenciesList pkDependencies = m_oAppObject.LocalDataAccess.GetPKDependencies(0, pkVersionID, null, false);

            // Marked as visited before recursing, so a dependency chain that leads back to this
            // version is not followed again.
            lstCheckedVersions.Add(pkVersionID);

            foreach (PKBrandDependencies pkDependency in pkDependencies)
            {
                if (!dependentPKs.Contains(pkDependency.PKVersion))
                {
                    dependentPKs.Add(pkDependency.PKVersion);
                }

                // Self-references and versions already expanded are skipped, which ends the
                // recursion even when dependencies form a cycle.
                if (pkVersionID != pkDependency.PKVersion && !lstCheckedVersions.Contains(pkDependency.PKVersion))
                {
                    List<int> subDependency = GetAllDependencies(pkDependency.PKVersion, lstCheckedVersions);
                    foreach (int subPK in subDependency)
                    {
                        if (!dependentPKs.Contains(subPK))
                        {
                            dependentPKs.Add(subPK);
                        }
                    }
                }
            }

            return dependentPKs;
        }

        /// <summary>
        /// Reads the first line of PK&lt;version&gt;\pk_access.txt under the working path and
        /// parses it as yyyy-MM-dd. It returns MinValue when the file is missing or the line does
        /// not parse.
        /// </summary>
        private DateTime GetLastAccessedFromFileSystem(int pkVersion, string workingPath)
        {
            DateTime lastAccessed = DateTime.MinValue;

            string pkAccessedPath = this.m_sCenterpointPath + @"\" + workingPath + @"\PK" + pkVersion.ToString() + @"\pk_access.txt";

            if (File.Exists(pkAccessedPath))
            {
                string line;
                //Read the last access from file
                using (StreamReader reader = new StreamReader(pkAccessedPath))
                {
                    line = reader.ReadLine();
                    reader.Close();
                }

                // Parse failures are swallowed, including the null line from an empty file, so
                // lastAccessed stays MinValue.
                try
                {
                    lastAccessed = DateTime.ParseExact(line, "yyyy-MM-dd", CultureInfo.InvariantCulture);
                }
                catch
                {
                }
            }

            return lastAccessed;
        }

        /// <summary>
        /// Returns the PK folder size in kilobytes. It reads the cached byte count from size.xml
        /// when that file exists. Otherwise it sums every file recursively and writes the byte
        /// total to size.xml. A missing folder gives 0 and no cache file is written.
        /// </summary>
        private long GetPKSize(Guid VersionID)
        {
            bool bSaveSizeXml = false;

            long lSize = 0;

            ConfiguratorStruct config = m_oAppObject.LocalDataAccess.GetPKManagementInfo(VersionID);

            string pkPath = this.m_sCenterpointPath + @"\" + config.WorkingPath + @"\pk" + config.PKVersion.ToString();

            if (Directory.Exists(pkPath))
            {
                // The cached value is used as is, so it reflects the folder contents at the time
                // size.xml was first written.
                if (System.IO.File.Exists(pkPath + @"\size.xml"))
                {
                    //Get the size above from file
                    lSize = GetSize(pkPath + @"\size.xml");
                }
                else
                {//First time to get the size (Slow, may last over 90 seconds), so save the result.
                    bSaveSizeXml = true;

                    DirectoryInfo di = new DirectoryInfo(pkPath);

                    foreach (FileInfo fi in di.GetFiles())
                    {
                        lSize = lSize + fi.Length;
                    }

                    foreach (DirectoryInfo subdi in di.GetDirectories())
                    {
                        lSize = lSize + this.ProcessSub(subdi);
                    }
                }
            }

            // The file is written after measuring and stores bytes; the kilobyte conversion below
            // applies only to the returned value.
            if (bSaveSizeXml)
            {
                SaveSizeXML(pkPath + @"\size.xml", lSize);
            }

            // Integer division truncates, for example 3500000 bytes gives 3417 KB.
            if (lSize > 0)
            {
                lSize = lSize / 1024;
            }

            return lSize;
        }

        /// <summary>
        /// Reads the size element under the root of the given XML file and returns 0 when the root
        /// or the element is absent. Int64.Parse throws if the text is not a whole number.
        /// </summary>
        private long GetSize(string fileName)
        {
            long lSize = 0;

            XmlDocument doc = new XmlDocument();
            doc.Load(fileName);

            if (doc.DocumentElement != null)
            {
                XmlNode xNode = doc.DocumentElement.SelectSingleNode("size");
                if(xNode != null)
                {
                    lSize = Int64.Parse(xNode.InnerText);
                }
            }

            return lSize;
        }

        /// <summary>
        /// Writes a sizedata root element holding one size element with the byte count, which is
        /// the layout GetSize reads back.
        /// </summary>
        private void SaveSizeXML(string fileName, long size)
        {
            StringBuilder xmlData = new StringBuilder();

            using (XmlWriter writer = XmlWriter.Create(xmlData, XmlSettingHelper.GetSettings()))
            {
                writer.WriteStartElement("sizedata");

                writer.WriteStartElement("size", null);
                writer.WriteString(size.ToString());
                writer.WriteEndElement();
                
                writer.WriteEndElement();
                writer.Flush();
                writer.Close();
            }

            // The XML is built in memory first and then written in one call, replacing any
            // existing file.
            System.IO.File.WriteAllText(fileName, xmlData.ToString());
        }

        /// <summary>
        /// Recursively adds up the lengths of all files under the directory, skipping entries whose
        /// Exists check fails.
        /// </summary>
        private long ProcessSub(DirectoryInfo di)
        {
            long lSize = 0;

            foreach (FileInfo fi in di.GetFiles())
            {
                if (fi.Exists)
                {
                    lSize = lSize + fi.Length ;
                }
            }

            foreach (DirectoryInfo subdi in di.GetDirectories())
            {
                if (subdi.Exists)
                {
                    lSize = lSize + this.ProcessSub(subdi);
                }
            }
            return lSize;
        }

        /// <summary>
        /// A PK counts as present if BrandsHelper finds its database file or if Database\schema.xml
        /// exists in its folder. In a terminal session using the shared app folder, the database is
        /// looked up under TerminalServerDatabaseDirectory, while schema.xml is still looked up
        /// under the application path.
        /// </summary>
        private bool PKExists(Guid VersionID)
        {
            bool bPKExists = false;

            ConfiguratorStruct config = m_oAppObject.LocalDataAccess.GetPKManagementInfo(VersionID);

            if (this.m_oAppObject.AppConfig.UseSharedAppFolderForTerminalServices && CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession())
            {
                if (BrandsHelper.Exists_PPlusDBFile(m_oAppObject.AppConfig.TerminalServerDatabaseDirectory + @"\" + config.WorkingPath + @"\pk" + config.PKVersion.ToString()) != BrandDatabaseType.NotFound)
                {
                    bPKExists = true;
                }
                else if (File.Exists(this.m_sCenterpointPath + @"\" + config.WorkingPath + @"\pk" + config.PKVersion.ToString() + @"\Database\schema.xml"))
                {
                    bPKExists = true;
                }
            }
            else
            {
                if (BrandsHelper.Exists_PPlusDBFile(m_sCenterpointPath + @"\" + config.WorkingPath + @"\pk" + config.PKVersion.ToString()) != BrandDatabaseType.NotFound)
                {
                    bPKExists = true;
                }
                else if (File.Exists(this.m_sCenterpointPath + @"\" + config.WorkingPath + @"\pk" + config.PKVersion.ToString() + @"\Database\schema.xml"))
                {
                    bPKExists = true;
                }
            }

            return bPKExists;
        }

        /// <summary>
        /// After the user confirms, each selected version passes three checks in turn: it must not
        /// be a dependency of the latest PK, it must not be a transformation PK, and it must not be
        /// the only version left. Versions that pass are deleted, and the list is reloaded if any
        /// deletion ran.
        /// </summary>
        private void toolStripButtonDelete_Click(object sender, System.EventArgs e)
        {
            if (listViewVersions.SelectedItems.Count > 0)
            {
                if (ZALDETIABox.Show(PKManagementResources.Strings.AreYouSureYouWantToDeleteTheSelectedItemSIfAnyOfTheseVersionsAreRequiredToOpenAQuoteAtALaterTimeThenThisPKMustBeDownloadedFromTheServer,
                    PKManagementResources.Strings.DeletePKCaption, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    bool OKToRefresh = false;
                    m_lDependenciesOfLatestPK = null;

                    // All selected versions are collected first, so the dependency check can be
                    // skipped when the latest PK itself is among those being deleted.
                    List<int> pkToBeDeleted = new List<int>();
                    foreach (ListViewItem item in this.listViewVersions.SelectedItems)
                    {
                        pkToBeDeleted.Add(((PKVersionTag)item.Tag).PKVersion);
                    }

                    // Fetched once and reused for every selected item.
                    TransformationPKInfoList transList = m_oAppObject.LocalDataAccess.GetTransformationPKInfo();

                    foreach (ListViewItem item in this.listViewVersions.SelectedItems)
                    {
                        int pkVersion = Convert.ToInt32(((PKVersionTag)item.Tag).PKVersion);
                        bool bDelete = false;

                        List<int> brandsNotDependency = new List<int>();
                        //Validation for dependencies 
                        if (!pkToBeDeleted.Contains(m_iLatestPKVersion) && IsDependencyOfLatestPK(pkVersion, out brandsNotDependency))
                        {
                            ZALDETIABox.Show(String.Format(PKManagementResources.Strings.CanNotBeDeletedBecauseItIsADependencyOfTheLatestPK, pkVersion), PKManagementResources.Strings.DeletePKCaption);
                        }
                        //Validation for Transformation PK
                        else if(transList.ContainsPKVersion(pkVersion))
                        {
                            ZALDETIABox.Show(String.Format(PKManagementResources.Strings.CanNotBeDeletedBecauseItIsATransformationPKRelease, pkVersion), PKManagementResources.Strings.DeletePKCaption);
                        }
                        //Validation for last one PK
                        else if (m_oAppObject.LocalDataAccess.ConfiguratorVersionCount(m_gConfiguratorID) > 1)
                        {
                            bDelete = true;
                        }
                        else
                        {
                            bDelete = m_oAppObject.User.ValidateSecurity("CanDeleteAllPKs");

                            if (!bDelete)
                            {
                                ZALDETIABox.Show(String.Format(PKManagementResources.Strings.CanNotBeDeletedBecauseItIsTheOnlyVersionPresentOnThisMachine, pkVersion), PKManagementResources.Strings.DeletePKCaption);
                            }
                        }

                        if (bDelete)
                        {
                            // A non-empty list means the latest PK needs only some of this
                            // version's brands; the user is told that the unused brands will be
                            // deleted, and the list is passed to DeletePKVersion.
                            if (brandsNotDependency.Count > 0)
                            {
                                ZALDETIABox.Show(String.Format(PKManagementResources.Strings.UnusedBrandsOfThisPKWillBeDeleted, pkVersion), PKManagementResources.Strings.DeletePKCaption);
                            }

                            this.Cursor = Cursors.WaitCursor;

                            OKToRefresh = true;
                            //Delete the selection
                            Guid VersionID = ((PKVersionTag)item.Tag).VersionID;

                            ConfiguratorStruct pkManagementInfo = m_oAppObject.LocalDataAccess.GetPKManagementInfo(VersionID);

                            DeleteVersion deleteVersion = new DeleteVersion(m_oAppObject.LocalDataAccess);
                            // The record from GetPKManagementInfo gets the form's configurator ID,
                            // configurator type and version ID before it is passed to
                            // DeletePKVersion.
                            pkManagementInfo.ConfiguratorID = this.m_gConfiguratorID;
                            pkManagementInfo.ConfiguratorType = (int)this.m_eConfiguratorType;
                            pkManagementInfo.Version = VersionID;

                            deleteVersion.DeletePKVersion(pkManagementInfo, this.m_sCenterpointPath, brandsNotDependency);

                            this.Cursor = Cursors.Default;
                        }
                    }

                    //Update version information if OK is pressed
                    if (OKToRefresh)
                    {
                        this.LoadVersions();
                    }
                }
            }
        }

        /// <summary>
        /// Check if a pk belongs to the any brands dependencies
        /// </summary>
        /// <param name="versionToDelete"></param>
        /// <param name="brandsNotDependency">Brands that are not dependency; Can be deleted</param>
        /// <returns>true if it is a dependency</returns>
        private bool IsDependencyOfLatestPK(int versionToDelete, out List<int> brandsNotDependency)
        {
            // Filled only on the first call after a reset, so all selected items in one delete
            // share a single query.
            m_lDependenciesOfLatestPK = m_lDependenciesOfLatestPK ?? m_oAppObject.LocalDataAccess.GetPKDependencies((int)m_eConfiguratorType, m_iLatestPKVersion, null, false);
            PKBrandDependencies pkBrandDependencies = m_lDependenciesOfLatestPK.GetPKBrandDependencies(versionToDelete);
            brandsNotDependency = new List<int>();

            if (pkBrandDependencies != null)
            {
                List<int> brandsInPKToBeDeleted = m_oAppObject.LocalDataAccess.GetBrandIDs((int)m_eConfiguratorType, versionToDelete);
                foreach (int brand in brandsInPKToBeDeleted)
                {
                    if (!pkBrandDependencies.Brands.Contains(brand))
                    {
                        brandsNotDependency.Add(brand);
                    }
                }
            }
            return pkBrandDependencies != null && brandsNotDependency.Count == 0;
        }


        /// <summary>
        /// Reloads the list only when the download dialog returns OK.
        /// </summary>
        private void toolStripButtonDownloadPK_Click(object sender, System.EventArgs e)
        {
            FormDownloadPK f = new FormDownloadPK(this.Icon, m_oAppObject);
            if (f.ShowDialog(this) == DialogResult.OK)
            {
                this.LoadVersions();
            }
        }

        /// <summary>
        /// Fetches the comment from the remote database only for manufacturer users with exactly
        /// one item selected; any other selection clears the box.
        /// </summary>
        private void listViewVersions_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_oAppObject.User.Manufacturer && listViewVersions.SelectedItems.Count == 1)
            {
                this.textBoxComment.Text = m_oAppObject.RemoteDataAccessSQL.GetPKVersionComment(((PKVersionTag)listViewVersions.SelectedItems[0].Tag).VersionID);
            }
            else
            {
                this.textBoxComment.Text = string.Empty;
            }
        }
    }
}
