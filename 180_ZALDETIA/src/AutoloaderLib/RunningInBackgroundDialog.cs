using System;
using System.IO;
using System.Windows.Forms;

namespace ZALDETIA.AutoloaderLib
{
    public partial class RunningInBackgroundDialog : Form
    {
        private string m_sAppPath;

        private FileInfo m_fiWaitFile = null;

        private FileInfo m_fiHeartbeat = null;
        
        private int m_iWaitCounter = 0;
        
        private string m_sWaitMessage = string.Empty;

        private string m_sWaitMessageProgress = string.Empty;

        public RunningInBackgroundDialog(string AppPath, FileInfo Heartbeat)
        {
            InitializeComponent();

            m_sAppPath = AppPath;
            m_fiHeartbeat = Heartbeat;
        }

        private void StartWaiting()
        {
            lblProgress.Visible = true;
            m_iWaitCounter = 0;
            // Disabled so a second click cannot restart the wait while one is running.
            btnUpdateNow.Enabled = false;
            tmrWait.Enabled = true;
        }

        private void Cleanup()
        {
            try {
                if (m_fiWaitFile != null) {
                    // Need to refresh the file info in order to be able to delete
                    // if the file has existed for a long time
                    m_fiWaitFile.Refresh();
                    // Exceptions are swallowed so a locked or already removed file does not stop
                    // the dialog from closing.
                    if (m_fiWaitFile.Exists) {
                        m_fiWaitFile.Delete();
                    }
                }
            }
            catch {
            }
        }

        private void btnContinue_Click(object sender, EventArgs e)
        {
            // Let the app know we want to cancel the update check and continue into the application
            DialogResult = DialogResult.Cancel;
        }

        private void btnUpdateNow_Click(object sender, EventArgs e)
        {
            // Time to update cat!  Encapsulate the "Cancel" file.
            m_fiWaitFile = new FileInfo(m_sAppPath + "\\Cancel");
            // The Cancel file in the application folder asks the background process to stop. An
            // existing file is reused rather than recreated, so its old write time still counts
            // towards the timeout.
            if (!m_fiWaitFile.Exists) {
                m_fiWaitFile.Create().Close();
            }
            if (m_fiHeartbeat != null) {
                // FileInfo caches its state, so Refresh is needed for Exists and LastWriteTime to
                // be current.
                m_fiHeartbeat.Refresh();
            }

            // noooos thumpss!  If any odd thumpss comes in, like the file not
            // being found or the we've exited updating...
            if ((m_fiHeartbeat == null) 
                || (!m_fiHeartbeat.Exists) 
                || (DateTime.Now.Subtract(m_fiHeartbeat.LastWriteTime).TotalMinutes > 10))
            {        // The heartbeat has stopped...break out and proceed with ahhhh updte
                    // With the heartbeat missing or not written for over 10 minutes, no background
                    // process is treated as running and the update proceeds at once.
                    Cleanup();
                    DialogResult = DialogResult.OK;
            }
            else {
                m_sWaitMessage = "Waiting for background process to cancel";
                StartWaiting();
            }
        }

        private void tmrWait_Tick(object sender, EventArgs e)
        {
            m_iWaitCounter++;
            m_sWaitMessageProgress += ".";

            lblProgress.Text = m_sWaitMessage + m_sWaitMessageProgress;

            // Update the local wait file so we can monitor old ones and delete later
            if (m_fiWaitFile != null) {
                m_fiWaitFile.Refresh();
            }

            // If the "Cancel" file has been deleted or it has been more than 10 minutes...
            if ((m_fiWaitFile == null) || 
                (!m_fiWaitFile.Exists) ||
                (DateTime.Now.Subtract(m_fiWaitFile.LastWriteTime).TotalMinutes > 10)) {

                // Deletion of the Cancel file, or a Cancel file last written over 10 minutes ago
                // (about 600 ticks at the 1000 ms interval), ends the wait.
                Cleanup();
                DialogResult = DialogResult.OK;
            }

            // The label gains one dot per tick. It is reset after showing 20 dots and then starts
            // again from one.
            if (m_iWaitCounter % 20 == 0) {
                m_sWaitMessageProgress = string.Empty;
            }
        }
    }
}
