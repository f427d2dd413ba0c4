/*
 * Lets the user pick file extensions from a checklist and sends matching files from the
 * application folder to support. Submit confirms the choice, shows a progress box and runs
 * SendFiles on a thread-pool thread while the box is shown modally. SendFiles rebuilds a hidden
 * SupportFiles folder that mirrors the application's directory tree, with paths starting with
 * \Save left out. It copies files of each checked type into that tree, zips it, uploads the bytes
 * of the .zip.b64 file and then deletes the temporary folder and file. Progress goes up to 50
 * across the checked types, then to 75 after zipping and 100 after upload.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.IO;
using System.Threading;
using ZALDETIA.FileCompressor;
using ZALDETIA.ApplicationObject;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CenterpointQuoteControls;
using WeltaRia.Log;

namespace WeltaRia
{
	public class FormSendFiles : System.Windows.Forms.Form
	{
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Help_Menu/Files_to_Send_Form.htm";
        private System.Windows.Forms.ListView lvFiles;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnSubmit;
		private System.Windows.Forms.Button btnSelect;
		private System.Windows.Forms.Button btnDeselect;
		private System.Windows.Forms.Label lbInfo;
        /// <summary>
        /// Built from the application path in the constructor and used once per send to zip the
        /// support folder.
        /// </summary>
        private ZALDETIA.FileCompressor.DalviNo m_oCompressor;
        private ZALDETIA.RemoteDataAccess.IRemoteDataAccess m_oRemoteDataAccess;
        private string m_sApplicationPath;
        private string m_sSupportFolder;
		/// <summary>
		/// Only used to size the results array passed by reference to the compressor's Zip call.
		/// </summary>
		public const int CHUNK_SIZE = 92160;
        /// <summary>
        /// Holds the progress box of the send in progress, so SendFiles can report progress values
        /// to it.
        /// </summary>
        private ZALDETIAThreadBox4 tb;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// The support folder is a child of appPath, so it sits inside the tree that gets searched
		/// and mirrored.
		/// </summary>
		public FormSendFiles(string appPath, IRemoteDataAccess remoteDataAccess )
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_oCompressor = new DalviNo(appPath, null);
            m_oRemoteDataAccess = remoteDataAccess;
            m_sApplicationPath = appPath;
            m_sSupportFolder = appPath + @"\SupportFiles";

            LoadFileList();
		}

        /// <summary>
        /// Each item's Tag holds the extension that FindFilesOfType appends to "*" as its search
        /// pattern; the text is only the label shown.
        /// </summary>
        private void LoadFileList()
        {
            ListViewItem i = new ListViewItem(".log Files");
            i.Tag = ".log";
            this.lvFiles.Items.Add(i);
            i = new ListViewItem(".enc Files");
            i.Tag = ".enc";
            this.lvFiles.Items.Add(i);
            i = new ListViewItem(".xml Files");
            i.Tag = ".xml";
            this.lvFiles.Items.Add(i);
            i = new ListViewItem(".ver Files");
            i.Tag = ".ver";
            this.lvFiles.Items.Add(i);
            i = new ListViewItem(".config Files");
            i.Tag = ".config";
            this.lvFiles.Items.Add(i);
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSendFiles));
            this.lvFiles = new System.Windows.Forms.ListView();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnSubmit = new System.Windows.Forms.Button();
            this.btnSelect = new System.Windows.Forms.Button();
            this.btnDeselect = new System.Windows.Forms.Button();
            this.lbInfo = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // lvFiles
            // 
            resources.ApplyResources(this.lvFiles, "lvFiles");
            this.lvFiles.CheckBoxes = true;
            this.lvFiles.FullRowSelect = true;
            this.lvFiles.Name = "lvFiles";
            this.lvFiles.UseCompatibleStateImageBehavior = false;
            this.lvFiles.View = System.Windows.Forms.View.List;
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnSubmit
            // 
            resources.ApplyResources(this.btnSubmit, "btnSubmit");
            this.btnSubmit.Name = "btnSubmit";
            this.btnSubmit.UseVisualStyleBackColor = true;
            this.btnSubmit.Click += new System.EventHandler(this.btnSubmit_Click);
            // 
            // btnSelect
            // 
            resources.ApplyResources(this.btnSelect, "btnSelect");
            this.btnSelect.Name = "btnSelect";
            this.btnSelect.UseVisualStyleBackColor = true;
            this.btnSelect.Click += new System.EventHandler(this.btnSelect_Click);
            // 
            // btnDeselect
            // 
            resources.ApplyResources(this.btnDeselect, "btnDeselect");
            this.btnDeselect.Name = "btnDeselect";
            this.btnDeselect.UseVisualStyleBackColor = true;
            this.btnDeselect.Click += new System.EventHandler(this.btnDeselect_Click);
            // 
            // lbInfo
            // 
            resources.ApplyResources(this.lbInfo, "lbInfo");
            this.lbInfo.Name = "lbInfo";
            // 
            // FormSendFiles
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lbInfo);
            this.Controls.Add(this.btnDeselect);
            this.Controls.Add(this.btnSelect);
            this.Controls.Add(this.btnSubmit);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.lvFiles);
            this.Name = "FormSendFiles";
            this.ShowIcon = false;
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			// When the form is shown modally, setting DialogResult closes it.
			this.DialogResult = DialogResult.Cancel;
		}

        /// <summary>
        /// Needs at least one checked type, otherwise it shows an error and returns; a No answer
        /// also stops here. The box goes to both the worker, as its state argument, and tb.
        /// ShowDialog keeps the user on it until it returns, and only then is it disposed.
        /// </summary>
        private void btnSubmit_Click(object sender, System.EventArgs e)
        {
            bool bAreFilesChecked = false;
            foreach (ListViewItem i in lvFiles.Items)
            {
                if (i.Checked)
                {
                    bAreFilesChecked = true;
                    break;
                }
            }

            if (bAreFilesChecked)
            {
                if (ZALDETIABox.Show(WeltaRia.CenterpointResources.Strings.AreYouSureYouWantToSendSelectedFileTypesToSupport
                    , CenterpointResources.Strings.AttemptingToSendFiles, MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.No)
                {
                    return;
                }
            }
            else
            {
                ZALDETIABox.Show(CenterpointResources.Strings.YouMustSelectFileTypesToSendBeforeAttemptingToSendToSupport, CenterpointResources.Strings.ErrorSendingFiles);
                return;
            }

            ZALDETIAThreadBox4 box = new ZALDETIAThreadBox4(CenterpointResources.Strings.SendingFiles, CenterpointResources.Strings.Support);
            tb = box;
            ThreadPool.QueueUserWorkItem( SendFiles, box);

            box.ShowDialog();
            box.Dispose();
            box = null;
        }

        /// <summary>
        /// Runs on a thread-pool thread with the progress box as its argument; a null argument does
        /// nothing. The box's start and stop delegates are run through Invoke, and only while its
        /// UI exists and it has not been canceled. Any exception is logged to Error.log in the
        /// application folder and reported in a message box, and the stop delegate still runs after
        /// it.
        /// </summary>
        private void SendFiles(object o)
		{
			if (o == null)
				return;

			IASIProgressCallback4 intf = o as IASIProgressCallback4;
			ZALDETIAThreadBox4 box4 = (ZALDETIAThreadBox4)intf;
			ZALDETIAThreadBox4.NoParameterDelegate startdelegate = new ZALDETIAThreadBox4.NoParameterDelegate(box4.InitializeByDelegateOnly);
			ZALDETIAThreadBox4.NoParameterDelegate stopdelegate = new ZALDETIAThreadBox4.NoParameterDelegate(box4.TerminateByDelegateOnly);

			if (box4.UICreated && !box4.Canceled)
				box4.Invoke(startdelegate);

            try
            {
                // Must come before the copies, because File.Copy needs the mirrored target
                // directories to exist already.
                CreateSupportDirectory();
                int iFilesCount = 0;
                foreach (ListViewItem i in this.lvFiles.Items)
                {
                    if (i.Checked)
                        iFilesCount++;
                }

                // The first 50 points are split evenly, with integer division, among checked
                // types: 3 types give 16 each, ending at 48; 5 give 10 each, ending at 50. The
                // zero case cannot come from Submit, which requires a checked type.
                int perProgressValue = iFilesCount != 0 ? 50 / iFilesCount : 50;
                int progressCount = 0;
                foreach (ListViewItem i in this.lvFiles.Items)
                {
                    if (i.Checked)
                    {
                        FindFilesOfType(i.Tag as string);
                        progressCount += perProgressValue;
                        tb.SetCurrentValue(progressCount);
                    }
                }

                int[] oResults = new int[CHUNK_SIZE];
                string[] path = { m_sSupportFolder };

                m_oCompressor.Zip(path, m_sApplicationPath, Source.Support, true, false, ref oResults);
                tb.SetCurrentValue(75);

                // Reads the bytes at the support folder path with ".zip.b64" appended and sends
                // them with SaveSupportData; the folder and that file are removed only after the
                // upload call returns.
                m_oRemoteDataAccess.SaveSupportData(File.ReadAllBytes(m_sSupportFolder + ".zip.b64"));

                tb.SetCurrentValue(100);

                if (Directory.Exists(m_sSupportFolder))
                    Directory.Delete(m_sSupportFolder, true);

                File.Delete(m_sSupportFolder + ".zip.b64");
            }
            catch (Exception er)
            {
                LogUtility serverLogger = new LogUtility(m_sApplicationPath, "Error.log", false);
                serverLogger.PostMessage(er.Message, er.Source, er.StackTrace);
                ZALDETIABox.Show(CenterpointResources.Strings.SendFilesFailed, CenterpointResources.Strings.Support);
            }

            if (box4.UICreated && !box4.Canceled)
                box4.Invoke(stopdelegate);
        }
        
        private void btnSelect_Click(object sender, System.EventArgs e)
        {
            foreach (ListViewItem i in lvFiles.Items)
                i.Checked = true;
        }

        private void btnDeselect_Click(object sender, System.EventArgs e)
        {
            foreach (ListViewItem i in lvFiles.Items)
                i.Checked = false;
        }

        /// <summary>
        /// Searches every subdirectory for "*"+fileType and copies each hit to the same relative
        /// path under the support folder, overwriting any existing file. The relative part is the
        /// path after the application path, so app\Data\a.log goes to app\SupportFiles\Data\a.log,
        /// and paths starting with \Save are skipped.
        /// </summary>
        private void FindFilesOfType(string fileType)
        {

            string[] files = Directory.GetFiles(m_sApplicationPath, "*" + fileType, 
                SearchOption.AllDirectories);

            foreach (string file in files)
            {
                FileInfo fi = new FileInfo(file);
                if (fi.Exists && !file.Substring(m_sApplicationPath.Length).StartsWith(@"\Save"))
                {
                    File.Copy(file, m_sSupportFolder + file.Substring(m_sApplicationPath.Length), true);
                }
            }
        }

        /// <summary>
        /// Deletes any leftover support folder before listing directories, so the old copy is not
        /// mirrored into the new one. The list is taken before the new folder is created for the
        /// same reason. The new folder's attributes are set to Hidden, and each listed directory
        /// outside \Save gets a matching empty directory under it.
        /// </summary>
        private void CreateSupportDirectory()
        {
            if (Directory.Exists(m_sSupportFolder))
                Directory.Delete(m_sSupportFolder, true);

            string[] directories = Directory.GetDirectories(m_sApplicationPath, "*", SearchOption.AllDirectories);

            Directory.CreateDirectory(m_sSupportFolder);
            DirectoryInfo di = new DirectoryInfo(m_sSupportFolder);
            di.Attributes = FileAttributes.Hidden;

            foreach (string directory in directories)
            {
                if (!directory.Substring(m_sApplicationPath.Length).StartsWith(@"\Save"))
                    Directory.CreateDirectory(m_sSupportFolder + directory.Substring(m_sApplicationPath.Length));
            }
        }

	}
}
