/*
 * A status dialog that runs one FTP transfer of versioned XML files kept on the server as
 * HCGFiles/<distributor>/<version>/<version>.xml, either downloading the newest version or
 * uploading a new one. m_SecureFTP is assigned only in Connect, so Connect must succeed before
 * DownlaodProcess, SetPathAndVersion or UploadFile touch the server. The download path picks a
 * distributor folder, finds the highest numeric version folder, asks the user, then copies the
 * file into the temp folder. The upload path first has SetPathAndVersion compute the next version
 * and the remote and local paths, then UploadFile sends the temp file and queues vendor emails.
 * The steps share Version, FileName, LocalFilePath and the folder fields, and they stop early
 * whenever IsCancel is set, which closing the form always does.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using FileUtilities;

namespace ZALDETIA.AdministrativeUI
{
    public partial class FormFTPUploadDownloadFile : Form
    {
        /// <summary>
        /// Created in the constructor so that F1 or the caption help button opens a fixed topic in
        /// the compiled help file.
        /// </summary>
        private HelpProvider hpHelpProvider = null;
        private const string HELP_FILE_NAME = @"CalnoVio.chm"; //Constants for the class: the name and topic of the help file.
        private const string HELP_FILE_TOPIC = @"CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";

        /// <summary>
        /// Lets SetLabelText re-post itself to the UI thread with the message as its argument.
        /// </summary>
        delegate void SetLabelTextDelegate(string Message);

        /// <summary>
        /// Assigned only in Connect, and the other methods use it without a null check.
        /// </summary>
        SecureFTP m_SecureFTP;

        clsApplicationObject m_oAppObject;

        /// <summary>
        /// Root folder on the FTP server. Each distributor has a subfolder under it, and each
        /// version has a numeric subfolder under that.
        /// </summary>
        private const string FTPHCGDirecotry = @"HCGFiles";
        private const string FileExtension = ".xml";

        /// <summary>
        /// Only read when building the notification email body in SendMail.
        /// </summary>
        public string ApplicationVersion { get; set; }
        public string CustomVersion { get; set; }
        /// <summary>
        /// On download this holds the highest version found on the server, or -1 if none was found.
        /// On upload it holds the next version to create.
        /// </summary>
        public int Version { get; set; }
        /// <summary>
        /// Built as the temp path plus FileName. Path.GetTempPath ends with a separator, so version
        /// 7 gives "&lt;temp&gt;7.xml".
        /// </summary>
        public string LocalFilePath { get; set; }
        public string FileName { get; set; }

        public string BackendName { get; set; }
        /// <summary>
        /// Remote folder of the current version, e.g. "HCGFiles/D1/7".
        /// </summary>
        private string m_FTPVersionFolder;
        private string m_BackendFolderPath;

        /// <summary>
        /// Set by FormClosing, by user refusals and by some failure paths. Each step checks it
        /// between server calls, and nothing in this class sets it back to false.
        /// </summary>
        public bool IsCancel = false;
        /// <summary>
        /// Sets the wait cursor and disables Cancel, derives the remote folder and file name from
        /// Version and m_BackendFolderPath, then downloads into the temp folder. Any exception
        /// returns false and leaves the cursor and label unchanged for the caller to handle.
        /// </summary>
        private bool DownlaodFile()
        {
            try
            {
                if (this.InvokeRequired)
                    this.Invoke(new Action(() =>
                    {
                        this.Cursor = Cursors.WaitCursor;
                    }));
                else
                    this.Cursor = Cursors.WaitCursor;

                if (btnCancel.InvokeRequired)
                    btnCancel.Invoke(new Action(() =>
                    {
                        btnCancel.Enabled = false;  //disable cancel button while the file is transfering
                    }));
                else
                    btnCancel.Enabled = false;

                // Example: Version 5 with m_BackendFolderPath "HCGFiles/D1" reads
                // HCGFiles/D1/5/5.xml and writes <temp>5.xml.
                FileName = Version.ToString() + FileExtension;
                string tempFolder = Path.GetTempPath();
                m_FTPVersionFolder = m_BackendFolderPath + "/" + Version.ToString();
                string fileDestination = tempFolder + FileName;
                LocalFilePath = fileDestination;
                m_SecureFTP.DownloadFile(m_FTPVersionFolder, tempFolder, FileName, FileName, false, true);

                SetLabelText(AdministrativeUIresources.Strings.Filesuccessfullydownlaodedfromtheserver);

                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Returns without prompting if the vendor table has no addresses. Otherwise it asks on the
        /// UI thread and queues one message per non-empty address.
        /// </summary>
        private void SendMail()
        {
            HashSet<string> hsEmail = m_oAppObject.RemoteDataAccessSQL.GetEmailFromPKVendorTable();

            if (hsEmail.Count == 0)
                return;

            // Both branches assign this value, and only an explicit No stops the queueing.
            DialogResult bResDelete = DialogResult.Yes;
            if (this.InvokeRequired)
                this.Invoke(new Action(() =>
                {
                    bResDelete =
                        MessageBox.Show(AdministrativeUIresources.Strings.Wouldyouliketosendthevendorsanautomaticemailaboutthisversion, "FTP Notification",
                                        MessageBoxButtons.YesNo);

                }));
            else
            {
                bResDelete =
                    MessageBox.Show(AdministrativeUIresources.Strings.Wouldyouliketosendthevendorsanautomaticemailaboutthisversion, "FTP Notification",
                                    MessageBoxButtons.YesNo);
            }
            if (bResDelete == System.Windows.Forms.DialogResult.No)
                return;


            const string strBody0 = "A new version of hierarchical custom groups is available";

            // ElementAt walks the HashSet from the start on each call. Each stored address is
            // still visited exactly once.
            for (int i = 0; i < hsEmail.Count; i++)
            {
                if (hsEmail.ElementAt(i) != null && !string.IsNullOrEmpty(hsEmail.ElementAt(i)))
                {

                    string strBody = "A new version of the hierarchical custom groups is available on the FTP server.\n\n";
                    // The date is taken when the mail is queued, which is right after the upload
                    // succeeds.
                    strBody += "     It was exported to the FTP server on " + DateTime.Now.ToShortDateString() + "\n";
                    strBody += "     Hierarchical custom groups version: " + Version.ToString() + "\n";
                    strBody += "     Current application version: " + this.ApplicationVersion + "\n";
                    strBody += "     Custom application version: " + this.CustomVersion + "\n\n";
                    strBody += m_oAppObject.AppConfig.DistributorNameForClientExport + "\n";
                    strBody += "Thank you.";

                    // Adds an email address to the email queue
                    m_oAppObject.RemoteDataAccessSQL.AddToEmailQueue(
                        Guid.Empty,
                        m_oAppObject.AppConfig.VendorExportHierarchyEmailFromAddresses,
                        hsEmail.ElementAt(i).ToString(),
                        strBody,
                        strBody0,
                        string.Empty);
                }
            }

        }


        /// <summary>
        /// Closing raises FormClosing, so the OK button also sets IsCancel.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Runs on every close, so a worker still running stops at its next IsCancel check.
        /// </summary>
        private void FTPUploadDownloadFile_FormClosing(object sender, FormClosingEventArgs e)
        {
            IsCancel = true;
        }

        /// <summary>
        /// isDownload only changes the caption; upload and download share the same layout.
        /// </summary>
        public FormFTPUploadDownloadFile(clsApplicationObject appObject,bool isDownload)
        {
            m_oAppObject = appObject;
            InitializeComponent();

            //Help File Integration
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            if (isDownload == true)
                this.Text = AdministrativeUIresources.Strings.DownloadfilefromtheFTPserver;
        }

        /// <summary>
        /// Disables OK while connecting. On success OK stays disabled and true is returned. On any
        /// exception it shows the settings error, re-enables OK so the user can close, disables
        /// Cancel and returns false.
        /// </summary>
        public bool Connect()
        {
            if (btnOK.InvokeRequired)
                btnOK.Invoke(new Action(() => 
                {
                    btnOK.Enabled = false;
                }));
            else
                btnOK.Enabled = false;

            SetLabelText(AdministrativeUIresources.Strings.ConnectingToTheFTPServer);

            try
            {
                m_SecureFTP = GetSecureFTP(
                            m_oAppObject.AppConfig.VendorExportHierarchyFTPURL,
                            m_oAppObject.AppConfig.VendorExportHierarchyFTPUserName, 
                            m_oAppObject.AppConfig.VendorExportHierarchyFTPPassword,
                            m_oAppObject.AppConfig.VendorExportHierarchyFTPProxyHost, 
                            m_oAppObject.AppConfig.VendorExportHierarchyFTPProxyPort, 
                            m_oAppObject.AppConfig.VendorExportHierarchyFTPProxyUser, 
                            m_oAppObject.AppConfig.VendorExportHierarchyFTPProxyPassword);

                m_SecureFTP.Connect();

                return true;
            }
            catch
            {
                SetLabelText(AdministrativeUIresources.Strings.UnableToConnectToTheFTPServerPleaseCheckYourSettings);

                if (btnOK.InvokeRequired)
                    btnOK.Invoke(new Action(() =>
                    {
                        btnOK.Enabled = true;
                    }));
                else
                    btnOK.Enabled = true;   //stop button

                if (btnCancel.InvokeRequired)
                    btnCancel.Invoke(new Action(() =>
                    {
                        btnCancel.Enabled = false;
                    }));
                else
                    btnCancel.Enabled = false;

                return false;
            }
        }

        /// <summary>
        /// The proxy is used only when both host and port are non-blank; proxy user and password
        /// may be blank. For example, host "proxy" with an empty port connects directly.
        /// </summary>
        public static SecureFTP GetSecureFTP(string FTPAddress, string FTPUsername, string FTPPassword, string FTPProxyHost, string FTPProxyPort, string FTPProxyUser, string FTPProxyPassword)
        {
            if (string.IsNullOrWhiteSpace(FTPProxyHost) || string.IsNullOrWhiteSpace(FTPProxyPort))
            {
                return new SecureFTP(FTPAddress, FTPUsername, FTPPassword);
            }

            return new SecureFTP(FTPAddress, FTPUsername, FTPPassword, SecureFTP.ProxyType.HttpConnect, FTPProxyHost, FTPProxyPort, FTPProxyUser, FTPProxyPassword);

        }

        /// <summary>
        /// Chooses a distributor folder, finds its highest numeric version, compares that with the
        /// version recorded in the database, asks the user, and downloads. Every early exit leaves
        /// a message on the label.
        /// </summary>
        public void DownlaodProcess()
        {
            
            string selectedDistributor = string.Empty;
            int distributorVersion = -1;
            Version = -1; //Initialize the version to -1 because version starts at 0 on export
            
            if (IsCancel)
                return;

            SetLabelText(AdministrativeUIresources.Strings.CheckingForTheNewestVersionOnTheFTPServer);

            List<string> liDistributorFolders = null;

            // A missing root folder cancels the run and re-enables OK so the dialog can be closed.
            if (!m_SecureFTP.Exists(FTPHCGDirecotry, false))
            {
                SetLabelText(AdministrativeUIresources.Strings.ThereIsNoStoreHierarchyAvailableOnTheFTPServer);
                IsCancel = true;

                if (btnOK.InvokeRequired)
                    btnOK.Invoke(new Action(() => {
                        btnOK.Enabled = true;   //stop button
                    }));
                else
                    btnOK.Enabled = true;   //stop button

                return;
            }
            else
            {
                // One folder is taken as-is and several open a selection dialog. With zero
                // folders, selectedDistributor stays empty and the run goes on.
                liDistributorFolders = m_SecureFTP.GetFolderList(FTPHCGDirecotry, String.Empty, true);

                //There is more than one folder to select from
                if (liDistributorFolders.Count == 1)
                {
                    selectedDistributor = liDistributorFolders[0].ToString();
                }
                else if (liDistributorFolders.Count > 0)
                {
                    if (IsCancel)
                        return;

                    FormDistributorOption formDistributor = new FormDistributorOption(liDistributorFolders);
                    formDistributor.Icon = this.Icon;
                    formDistributor.ShowDialog(this);
                    
                    // Cancelling the selection dialog and confirming it with no name selected both
                    // end the run with the same user-stopped message.
                    if (!formDistributor.IsCancel)
                    {
                        if (!string.IsNullOrEmpty(formDistributor.BackendName))
                        {
                            selectedDistributor = formDistributor.BackendName;
                        }
                        else
                        {
                            SetLabelText(
                                AdministrativeUIresources.Strings.UnabletodownloadfilefromtheFTPserverbecausetheuserhasstoppedthedownloadprocess);
                            IsCancel = true;
                            if (btnCancel.InvokeRequired)
                                btnCancel.Invoke(new Action(() => {
                                    btnCancel.Enabled = false; //stop button
                                }));
                            else
                                btnCancel.Enabled = false; //stop button

                            return;
                        }
                    }
                    else
                    {
                        SetLabelText(
                            AdministrativeUIresources.Strings.UnabletodownloadfilefromtheFTPserverbecausetheuserhasstoppedthedownloadprocess);
                        IsCancel = true;
                        if (btnCancel.InvokeRequired)
                            btnCancel.Invoke(new Action(() => {
                                btnCancel.Enabled = false; //stop button
                            }));
                        else
                            btnCancel.Enabled = false; //stop button
                        
                        return;
                    }
                }
            }

            if (IsCancel)
                return;

            // The version already recorded for this distributor in the database; it decides which
            // prompt is shown below.
            distributorVersion = m_oAppObject.RemoteDataAccessSQL.GetClientDistributorVersion(selectedDistributor);

            m_BackendFolderPath = FTPHCGDirecotry + "/" + selectedDistributor;

            //Wants for all the subdirectory - check the store hierarchy version number
            liDistributorFolders = m_SecureFTP.GetFolderList(m_BackendFolderPath, String.Empty, true);

            // Names that do not parse as integers are skipped by the empty catch. Example: folders
            // "3", "10" and "old" give Version 10, because the comparison is numeric, not by
            // string.
            for (int i = 0; i < liDistributorFolders.Count; i++)
            {
                string folderName = liDistributorFolders[i].ToString();
                
                try
                {
                    int version = Convert.ToInt32(folderName);
                    if (version > Version)
                        Version = version;
                }
                catch
                {
                }
            }

            if (IsCancel)
                return;

            // Both prompts are yes/no, and answering No to either sets IsCancel in
            // ShowVersionAvailableMessage.
            if (Version > distributorVersion)
                this.ShowVersionAvailableMessage(AdministrativeUIresources.Strings.ThereisanewversionavailabletodownloadWouldyouliketodownloaditnow);
            else
                this.ShowVersionAvailableMessage(AdministrativeUIresources.Strings.ThereisnonewversionavailabletodownloadWouldyouliketodownloadthelatestversionagain);

            if (IsCancel)
                return;

            SetLabelText(AdministrativeUIresources.Strings.DownloadingFileFromTheFTPServer);
            // DownlaodFile reports success itself, so only the failure message is set here.
            if (!DownlaodFile())
            {
                SetLabelText(AdministrativeUIresources.Strings.UnabletodownloadfilefromtheFTPserverbecauseofanunknownconnectionerror);
            }

        }

        /// <summary>
        /// The flag is set when the user answers No. The method then re-enables OK, disables
        /// Cancel, sets IsCancel and shows the user-stopped message; a Yes answer changes nothing.
        /// </summary>
        private void ShowVersionAvailableMessage(string Message)
        {
            bool bDownloadNewVersion = false;

            if (this.InvokeRequired)
                this.Invoke(new Action(() =>
                {
                    if (MessageBox.Show(this, Message, this.Text, MessageBoxButtons.YesNo) == DialogResult.No)
                        bDownloadNewVersion = true;
                }));
            else
                if (MessageBox.Show(this, Message, this.Text, MessageBoxButtons.YesNo) == DialogResult.No)
                    bDownloadNewVersion = true;

            if (bDownloadNewVersion)
            {
                if (btnOK.InvokeRequired)
                    btnOK.Invoke(new Action(() =>
                    {
                        btnOK.Enabled = true;   //download button
                    }));
                else
                    btnOK.Enabled = true;   //download button

                if (btnCancel.InvokeRequired)
                    btnCancel.Invoke(new Action(() =>
                    {
                        btnCancel.Enabled = false;    //disable the cancel button
                    }));
                else
                    btnCancel.Enabled = false;    //disable the cancel button

                IsCancel = true;
                SetLabelText(AdministrativeUIresources.Strings.UnabletodownloadfilefromtheFTPserverbecausetheuserhasstoppedthedownloadprocess);
            }
        }

        /// <summary>
        /// Upload always targets the distributor named in AppConfig. It creates any missing
        /// folders, then sets Version to one more than the highest numeric version folder and
        /// derives FileName, LocalFilePath and m_FTPVersionFolder from it.
        /// </summary>
        public void SetPathAndVersion()
        {
            if (IsCancel)
                return;

            Version = 0;
            List<string> liFolders = null;

            m_BackendFolderPath = FTPHCGDirecotry + "/" + m_oAppObject.AppConfig.DistributorNameForClientExport;

            // With no root folder, both folders are created and Version goes from 0 to 1 without
            // listing anything.
            if (!m_SecureFTP.Exists(FTPHCGDirecotry, false))
            {
                Version++;
                m_SecureFTP.CreateDirectory(String.Empty, FTPHCGDirecotry, false);
                m_SecureFTP.CreateDirectory(String.Empty, m_BackendFolderPath, false);
            }
            else
            {
                // A newly created or empty backend folder lists nothing, so Version ends as 0 + 1
                // = 1.
                if (!m_SecureFTP.Exists(m_BackendFolderPath, false))
                    m_SecureFTP.CreateDirectory(String.Empty, m_BackendFolderPath, false);

                liFolders = m_SecureFTP.GetFolderList(m_BackendFolderPath, String.Empty, true);

                if (IsCancel)
                    return;

                for (int i = 0; i < liFolders.Count; i++)
                {
                    string folderName = liFolders[i].ToString();
                    try
                    {
                        int version = Convert.ToInt32(folderName);
                        // Because Version starts at 0, negative folder names are ignored. Example:
                        // folders 1, 2 and 5 give 5, then 6 after the increment below.
                        if (version >= Version)
                            Version = version;
                    }
                    catch
                    {
                    }
                }
                ++Version;
            }

            // UploadFile sends FileName from the temp folder and deletes LocalFilePath, so the XML
            // must be written to LocalFilePath before UploadFile runs.
            FileName = Version.ToString() + FileExtension;
            
            string tempFolder = Path.GetTempPath();
            LocalFilePath = tempFolder + FileName;
            m_FTPVersionFolder = m_BackendFolderPath + "/" + Version.ToString();
        }

        /// <summary>
        /// Creates the version folder, uploads the temp file, deletes the local copy, reports
        /// success and offers vendor emails. An exception from any of these, including SendMail,
        /// shows the upload-failed message. The cursor is always reset, but OK is re-enabled only
        /// when the run was not cancelled.
        /// </summary>
        public void UploadFile()
        {
            if (this.InvokeRequired)
                this.Invoke(new Action(() =>
                {
                    this.Cursor = Cursors.WaitCursor;
                }));
            else
                this.Cursor = Cursors.WaitCursor;

            if (btnCancel.InvokeRequired)
                btnCancel.Invoke(new Action(() =>
                {
                    btnCancel.Enabled = false;
                }));
            else
                btnCancel.Enabled = false;

            string tempFolder = Path.GetTempPath();
            
            if (!IsCancel)
            {
                try
                {
                    SetLabelText(AdministrativeUIresources.Strings.UploadingfiletotheFTPserver);

                    // Here the parent and child are passed separately, while SetPathAndVersion
                    // passes the full path as the child with an empty parent.
                    m_SecureFTP.CreateDirectory(m_BackendFolderPath, Version.ToString(), false);

                    m_SecureFTP.UploadFile(
                        m_FTPVersionFolder,
                        tempFolder, FileName, FileName);
                    
                    // Deleted only after the upload call returns, so a failed upload keeps the
                    // local file.
                    File.Delete(LocalFilePath);
                    
                    SetLabelText(AdministrativeUIresources.Strings.Filesuccessfullyuploadedtotheserver);

                    SendMail();
                }
                catch 
                {
                    SetLabelText(AdministrativeUIresources.Strings.UnabletouploadfiletotheFTPserver);
                }

                if (btnOK.InvokeRequired)
                    btnOK.Invoke(new Action(() =>
                    {
                        btnOK.Enabled = true;
                    }));
                else
                    btnOK.Enabled = true;
            }

            if (this.InvokeRequired)
                this.Invoke(new Action(() =>
                {
                    this.Cursor = Cursors.Default;
                }));
            else
                this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// BeginInvoke queues the update without blocking the worker, so the label can change after
        /// the caller has already moved on.
        /// </summary>
        public void SetLabelText(string Message)
        {
            if (this.InvokeRequired)
                this.BeginInvoke(new SetLabelTextDelegate(SetLabelText), Message);
            else
                this.lbMessage.Text = Message;
        }

        /// <summary>
        /// Restores OK and the default cursor only; Cancel and IsCancel are left as they are.
        /// </summary>
        public void SetDefaultSetting()
        {
            if (btnOK.InvokeRequired)
                btnOK.Invoke(new Action(() =>
                {
                    btnOK.Enabled = true;
                }));
            else
                btnOK.Enabled = true;


            if (this.InvokeRequired)
                this.Invoke(new Action(() =>
                {
                    this.Cursor = Cursors.Default;
                }));
            else
                this.Cursor = Cursors.Default;

        }
    }
}
