/*
 * Lists PK versions offered by the server that are not fully present locally, then downloads the
 * ones the user picks along with the versions they depend on. When the form loads, LoadVersions
 * fills the list view and stores each row's PKVersionInfo in the item's Tag. The Select button
 * collects the tagged rows and passes them to DownloadMultiplePKVersions. That method first
 * downloads dependent releases and then the selected ones, each through DownloadSinglePKVersion.
 * The dialog closes with OK only when that whole chain succeeds and at least one version was
 * actually downloaded.
 */
using ZALDETIA.Errorhandler;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;

using ZALDETIA.ApplicationObject;
using ZALDETIA.AutoloaderMgr;
using PKBrandDependenciesList = ZALDETIA.AutoloaderLib.PKBrandDependenciesList;
using PKBrandDependencies = ZALDETIA.AutoloaderLib.PKBrandDependencies;
using IncrementalPKTypes = ZALDETIA.AutoloaderLib.Shared.IncrementalPKTypes;

namespace WeltaRia.PKManagement
{
	public class FormDownloadPK : System.Windows.Forms.Form
	{
		private System.Windows.Forms.HelpProvider hpHelpProvider;

		#region help
		/// <summary>
		/// The compiled help file and topic path are wired to the form's help button in the
		/// constructor.
		/// </summary>
		private const string HELP_FILE_NAME = @"CenterPoint.chm";
		private const string HELP_FILE_TOPIC = @"CenterPoint/The_Tools_Menu/Download_PK.htm";
		#endregion

		/// <summary>
		/// Supplies the local and remote data access, the user's identity and session, and the app
		/// configuration used by every method below.
		/// </summary>
		clsApplicationObject oAppObject;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Splitter splitter1;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.TextBox textBoxComment;
        private System.Windows.Forms.Button butSelect;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.ListView listViewVersions;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeaderReleaseType;
        private System.Windows.Forms.Panel panelComment;
        private System.Windows.Forms.ColumnHeader columnHeaderArchived;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

        public FormDownloadPK(System.Drawing.Icon icon, clsApplicationObject AppObject)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            #region help
            //Enable Help Button
            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            // HelpButton puts the "?" button on the caption bar, and the keyword with
            // HelpNavigator.Topic opens HELP_FILE_TOPIC inside HELP_FILE_NAME.
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            #endregion

            this.Icon = icon;
            oAppObject = AppObject;

            // comments sections should be visible only to manufacturers
            panelComment.Visible = oAppObject.User.Manufacturer;

            // splitter is automatically hidden when one of docking panels is hidden
            // we need to restore it back
            splitter1.Visible = oAppObject.User.Manufacturer;
        }

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormDownloadPK));
			this.panel1 = new System.Windows.Forms.Panel();
			this.butSelect = new System.Windows.Forms.Button();
			this.butCancel = new System.Windows.Forms.Button();
			this.panel2 = new System.Windows.Forms.Panel();
			this.panel3 = new System.Windows.Forms.Panel();
			this.listViewVersions = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderReleaseType = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderArchived = new System.Windows.Forms.ColumnHeader();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.panelComment = new System.Windows.Forms.Panel();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.textBoxComment = new System.Windows.Forms.TextBox();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			this.panel3.SuspendLayout();
			this.panelComment.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.butSelect);
			this.panel1.Controls.Add(this.butCancel);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// butSelect
			// 
			resources.ApplyResources(this.butSelect, "butSelect");
			this.butSelect.Name = "butSelect";
			this.butSelect.Click += new System.EventHandler(this.butSelect_Click);
			// 
			// butCancel
			// 
			resources.ApplyResources(this.butCancel, "butCancel");
			this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.butCancel.Name = "butCancel";
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.panel3);
			this.panel2.Controls.Add(this.splitter1);
			this.panel2.Controls.Add(this.panelComment);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// panel3
			// 
			this.panel3.Controls.Add(this.listViewVersions);
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Name = "panel3";
			// 
			// listViewVersions
			// 
			this.listViewVersions.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeaderReleaseType,
            this.columnHeaderArchived});
			resources.ApplyResources(this.listViewVersions, "listViewVersions");
			this.listViewVersions.FullRowSelect = true;
			this.listViewVersions.Name = "listViewVersions";
			this.listViewVersions.UseCompatibleStateImageBehavior = false;
			this.listViewVersions.View = System.Windows.Forms.View.Details;
			this.listViewVersions.SelectedIndexChanged += new System.EventHandler(this.listViewVersions_SelectedIndexChanged);
			// 
			// columnHeader1
			// 
			resources.ApplyResources(this.columnHeader1, "columnHeader1");
			// 
			// columnHeader2
			// 
			resources.ApplyResources(this.columnHeader2, "columnHeader2");
			// 
			// columnHeader3
			// 
			resources.ApplyResources(this.columnHeader3, "columnHeader3");
			// 
			// columnHeaderReleaseType
			// 
			resources.ApplyResources(this.columnHeaderReleaseType, "columnHeaderReleaseType");
			// 
			// columnHeaderArchived
			// 
			resources.ApplyResources(this.columnHeaderArchived, "columnHeaderArchived");
			// 
			// splitter1
			// 
			resources.ApplyResources(this.splitter1, "splitter1");
			this.splitter1.Name = "splitter1";
			this.splitter1.TabStop = false;
			// 
			// panelComment
			// 
			this.panelComment.Controls.Add(this.groupBox1);
			resources.ApplyResources(this.panelComment, "panelComment");
			this.panelComment.Name = "panelComment";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.textBoxComment);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// textBoxComment
			// 
			resources.ApplyResources(this.textBoxComment, "textBoxComment");
			this.textBoxComment.Name = "textBoxComment";
			this.textBoxComment.ReadOnly = true;
			// 
			// FormDownloadPK
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.Name = "FormDownloadPK";
			this.Load += new System.EventHandler(this.FormDownloadPK_Load);
			this.panel1.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.panel3.ResumeLayout(false);
			this.panelComment.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.ResumeLayout(false);

        }
		#endregion

		/// <summary>
		/// The list is filled on Load rather than in the constructor, so the server is queried only
		/// when the form is actually shown.
		/// </summary>
		private void FormDownloadPK_Load(object sender, System.EventArgs e)
		{
			LoadVersions();		
		}

		void LoadVersions()
		{
            CPBrandList brands = null;

			PKVersionInfoList pkList = null;
			// The wait cursor covers the server request and the per-version local checks, and is
			// reset after the loop.
			Cursor.Current = Cursors.WaitCursor;
			// The server list is requested for the standard (window and door) configurator and the current
			// user. On any other return code the list stays empty.
			if (oAppObject.RemoteDataAccess.FillServerPKInfo(ref pkList, oAppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor), oAppObject.User.UserID) == WeltaRia.WebCommon.ReturnCodes.Success)
			{
				foreach(PKVersionInfo oInfo in pkList)
				{
					// A server version becomes a row when its ID is unknown to the local database
					// or its PK folder is not found locally, so versions already installed are
					// left out of the list.
					if(!oAppObject.LocalDataAccess.CheckForPKVersion(oInfo.VersionID) || !oAppObject.LocalDataAccess.PKFolderExists(oInfo.ConfiguratorID, oInfo.Version, null, true, out brands, false))
					{
						System.Windows.Forms.ListViewItem item = new ListViewItem();
						item.Text = oInfo.Version.ToString();

						// DateTime.MinValue is treated as "no release date" and shown as "N/A".
						if (oInfo.ReleaseDate != DateTime.MinValue)
							item.SubItems.Add(oInfo.ReleaseDate.ToShortDateString());
						else
							item.SubItems.Add("N/A");

						item.SubItems.Add(((PKTypes)oInfo.PKType).ToString());
						// Only Full and Incremental add a sub-item here; for any other value
						// nothing is added, and the Archived text that follows moves one column to
						// the left.
						switch ((IncrementalPKTypes)oInfo.IncrementalPKType)
						{
							case IncrementalPKTypes.Full:
								item.SubItems.Add("Full");
								break;
							case IncrementalPKTypes.Incremental:
								item.SubItems.Add("Incremental");
								break;
						}

						if (oInfo.Archived)
						{
							item.SubItems.Add("True");
						}
						else
						{
							item.SubItems.Add("False");
						}

						// butSelect_Click and the selection handler read this Tag back to get the
						// server's version record.
						item.Tag = oInfo;

						listViewVersions.Items.Add(item);
					}
				}
			}
			Cursor.Current = Cursors.Default;
		}

        /// <summary>
        /// Performs download of single PK version
        /// </summary>
        bool DownloadSinglePKVersion(Guid gDownload, CPBrandList MissingBrands, List<int> BrandDependencies)
        {
            // Only DownloadingError, NoFreeDiskSpace and NoWriteAccess make this return false;
            // PKAlreadyExist and any other result count as success.
            bool bSuccess = true;

            // create a new autoloader manager
            // note that the root PK path for the downloading PKs is determined based on
            // the PK type, (if the selected workspace is service PK media, but the selected  PK 
            // is a program PK, the autoloader manager will set the root PK path to the system workspace)
            AutoloaderManager oAutoM = new AutoloaderManager(oAppObject.AppConfig.RemoteServer1, oAppObject.AppConfig.AutoloaderService, oAppObject.AppConfig.SecureService,
                oAppObject.RootPKPath, oAppObject.LocalDataAccess,
                oAppObject.User.UserID, oAppObject.User.SessionCookie.SessionID,
                "Centerpoint", true, oAppObject.User.SessionCookie, oAppObject.User.UserName, oAppObject.User.Password);

            // MissingBrands and BrandDependencies narrow the download to those brands;
            // DownloadMultiplePKVersions passes null for both when it downloads a selected
            // release.
            PKDownloadResult enumresult = oAutoM.GetPKData(gDownload, MissingBrands, BrandDependencies);

            // The warning is shown only when both the form caption and the message text are
            // non-empty.
            string WarningMessage = PKDownloadResultHelper.GetPKDownloadResultErrorString(enumresult);
            string strCaption = this.Text;
            if (enumresult == PKDownloadResult.DownloadingError)
            {
                bSuccess = false;
            }
            else if (enumresult == PKDownloadResult.NoFreeDiskSpace)
            {
                bSuccess = false;
            }
            else if (enumresult == PKDownloadResult.NoWriteAccess)
            {
                bSuccess = false;
            }
            else if (enumresult == PKDownloadResult.PKAlreadyExist)
            {
                //bSuccess is true here
            }

            // Display any errors that occurred while the PK was downloading
            if (!String.IsNullOrEmpty(strCaption) && !String.IsNullOrEmpty(WarningMessage))
            {
                ZALDETIABox.Show(WarningMessage, strCaption);
            }

            // After a good download, clearing the configurator cache and reloading it lets the
            // local tables include the newly installed version.
            if (bSuccess == true) //download was performed successfully
            {
                // clear the cache, and fetch all the configurators
                // to update the local configurators table and the local data access cache
                oAppObject.LocalDataAccess.ClearConfiguratorsCache();
                oAppObject.LocalDataAccess.GetAllConfigurators();
            }
            // The error summary is written whatever the outcome.
            oAutoM.WriteErrorSummary();
            return bSuccess;
        }

        /// <summary>
        /// Archived versions are never downloaded; if any were selected, one warning covers them
        /// all. Returns true only if every attempted download succeeded and at least one selected
        /// release was downloaded.
        /// </summary>
        private bool DownloadMultiplePKVersions(List<PKVersionInfo> alPKVersions)
        {
            bool bSuccess = true;
            bool bSomethingIsDownloaded = false;  //identify that something is downloaded by user
            bool hasArchivedPkVersion = false;
            List<int> selectedVersions = new List<int>();

            foreach (PKVersionInfo pkInfo in alPKVersions)
            {
                if (!pkInfo.Archived)
                {
                    selectedVersions.Add(pkInfo.Version);
                }
                else
                {
                    hasArchivedPkVersion = true;
                }
            }

            if (hasArchivedPkVersion)
            {
                ZALDETIABox.Show(PKManagementResources.Strings.ArchiveWarningMessage, this.Text);
            }

            // Both lists are put in ascending version order, so for a selection of 12, 10 and 11
            // the downloads run 10, 11, 12.
            selectedVersions.Sort();
            alPKVersions.Sort(delegate(PKVersionInfo a, PKVersionInfo b) { return Comparer<int>.Default.Compare(a.Version, b.Version); });

            // create a new autoloader manager
            // note that the root PK path for the downloading PKs is determined based on
            // the PK type, (if the selected workspace is service PK media, but the selected  PK 
            // is a program PK, the autoloader manager will set the root PK path to the system workspace)
            AutoloaderManager oAutoM = new AutoloaderManager(oAppObject.AppConfig.RemoteServer1, oAppObject.AppConfig.AutoloaderService, oAppObject.AppConfig.SecureService,
                oAppObject.RootPKPath, oAppObject.LocalDataAccess,
                oAppObject.User.UserID, oAppObject.User.SessionCookie.SessionID,
                "Centerpoint", true, oAppObject.User.SessionCookie, oAppObject.User.UserName, oAppObject.User.Password);

            // Transformation releases are refreshed before the dependency list is requested.
            oAutoM.GetAndUpdateTransformationPKReleases();

            PKBrandDependenciesList oDependenciesList = null;

            //Get dependencies list from the server
            if (oAutoM.GetAllRelatedVersions3(selectedVersions, ref oDependenciesList, true))
            {
                //Download dependent releases
                foreach (PKBrandDependencies brandDependency in oDependenciesList)
                {
                    // A dependency entry with an empty ID is skipped. PKExists fills missingBrands
                    // so that only the absent brands of an already-installed version are fetched.
                    Guid pkVersionID = brandDependency.PKVersionID;
                    CPBrandList missingBrands = null;
                    if (pkVersionID != Guid.Empty && !oAutoM.PKExists(pkVersionID, ref missingBrands, brandDependency.Brands))
                    {
                        // The first failed dependency download stops the loop, and the selected
                        // releases below are then skipped entirely.
                        if (!DownloadSinglePKVersion(pkVersionID, missingBrands, brandDependency.Brands))//quit downloader if something went wrong
                        {
                            bSuccess = false;
                            break;
                        }
                    }
                }

                //Download selected releases
                if (bSuccess)
                {
                    foreach (PKVersionInfo pkInfo in alPKVersions)
                    {
                        if(!pkInfo.Archived)
                        {
                            Guid freePKDownload = pkInfo.VersionID;
                            if (freePKDownload != Guid.Empty)
                            {
                                CPBrandList missingBrands = null;
                                if (!oAutoM.PKExists(freePKDownload, ref missingBrands, null))
                                {
                                    if (!DownloadSinglePKVersion(freePKDownload, missingBrands, null)) //quit downloader if something went wrong
                                    {
                                        bSuccess = false;
                                        break;
                                    }
                                    // Only a real download sets this flag; selected versions that
                                    // already exist locally are passed over without counting.
                                    bSomethingIsDownloaded = true;
                                }
                            }
                        }
                        
                    }
                }
            }
            else
            {
                // If the dependency list cannot be obtained, nothing is downloaded and the method
                // reports failure.
                bSuccess = false;
            }


            //If nothing is downloaded we return fail result to prevent FormDownload closing and server download flag incrementing.
            if (bSuccess && !bSomethingIsDownloaded)
            {
                // For example, selecting only archived versions, or only versions that PKExists
                // already finds, ends up here with false.
                bSuccess = false;
            }

            return bSuccess;
        }

		private void butSelect_Click(object sender, System.EventArgs e)
		{
			if(this.listViewVersions.SelectedItems.Count > 0)
			{
				List<PKVersionInfo> alPKVersions = new List<PKVersionInfo>();
				// Walking Items and testing Selected collects every highlighted row in list order;
				// the download method sorts them afterwards.
				foreach(ListViewItem lvItem in this.listViewVersions.Items)
				{
					if(lvItem.Selected)
					{
						alPKVersions.Add((PKVersionInfo)lvItem.Tag);
					}
				}
				Cursor tempCursor = Cursor.Current;

				try
				{
					Cursor.Current = Cursors.WaitCursor;
					if( DownloadMultiplePKVersions(alPKVersions) )
					{
						// Setting DialogResult on a modal form closes it; on failure the form
						// stays open so the user can choose again.
						DialogResult = DialogResult.OK;
					}
				}
				finally
				{
					// The cursor saved earlier is restored even if a download throws.
					Cursor.Current = tempCursor;
				}
			}
		}


		private void listViewVersions_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// comments are visible only to manufacturers
			if (oAppObject.User.Manufacturer && this.listViewVersions.SelectedItems.Count == 1)
			{
				// The comment is fetched from the server only for a manufacturer with exactly one
				// row selected; any other selection clears the box.
				textBoxComment.Text = oAppObject.RemoteDataAccessSQL.GetPKVersionComment(((PKVersionInfo)this.listViewVersions.SelectedItems[0].Tag).VersionID);
			}
			else
			{
				textBoxComment.Text = string.Empty;
			}

		}
	}
}
