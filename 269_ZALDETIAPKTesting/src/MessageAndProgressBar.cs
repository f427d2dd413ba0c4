/*
 * A user control that shows a status message and a progress bar for one result record at a time.
 * LoadData stores the record's ID, then sets the bar's maximum and value from the test options'
 * client list and the record's processed count. The UpdateProgress methods change the text or
 * value only when no ID is passed or the passed ID matches the stored one, so updates meant for
 * another record are ignored. Clear resets the stored ID to zero.
 */
using System.Windows.Forms;

namespace ZALDETIA.PKTesting
{
    public class MessageAndProgressBar : UserControl
    {
        /// <summary>
        /// ID of the record now shown; zero after construction or Clear.
        /// </summary>
        private int m_iDataID = 0;
        private System.ComponentModel.IContainer components = null;
        private Label lblMessage;
        private Label lblStatus;
        private ProgressBar pbStatus;

        public MessageAndProgressBar()
        {
            InitializeComponent();
        }

        public void Clear()
        {
            m_iDataID = 0;
            lblMessage.Text = string.Empty;
            pbStatus.Value = 0;
        }

        public void LoadData(ResultData data, ZALDETIA.CommonLibrary.PkTestingClass testOptions)
        {
            // Null data, or a record already shown, leaves the control unchanged.
            if (data != null && data.ID != m_iDataID)
            {
                m_iDataID = data.ID;
                if (testOptions != null && testOptions.Group != null && testOptions.Group.ClientIDs != null)
                {
                    // Maximum is set before Value because the bar rejects a Value above its
                    // Maximum; with 10 clients and 4 processed, the message reads "Processed 4 of
                    // 10 records...".
                    pbStatus.Maximum = testOptions.Group.ClientIDs.Count;
                    pbStatus.Value = data.ClientGroupingProcessedCount;
                    UpdateMessage(testOptions.Group.ClientIDs.Count, data.ClientGroupingProcessedCount);
                }
                else
                {
                    // With no client list the count passed is zero, so the message reports no
                    // records, while the bar keeps its earlier maximum and value.
                    UpdateMessage(0, data.ClientGroupingProcessedCount);
                }
            }
        }

        public void UpdateProgress(string message, int value, int? verificationID)
        {
            // A null verificationID applies the update whichever record is shown.
            if (!verificationID.HasValue || verificationID.Value == m_iDataID)
            {
                lblMessage.Text = message;
                pbStatus.Value = value;
                this.Refresh();
            }
        }
        public void UpdateProgressMessage(string message, int? verificationID)
        {
            if (!verificationID.HasValue || verificationID.Value == m_iDataID)
            {
                lblMessage.Text = message;
                this.Refresh();
            }
        }

        public void UpdateProgressValue(int value, int? verificationID)
        {
            if (!verificationID.HasValue || verificationID.Value == m_iDataID)
            {
                pbStatus.Value = value;
                this.Refresh();
            }
        }

        /// <summary>
        /// The zero check comes first, so 0 of 0 reads "no records" rather than finished; 5 of 5
        /// gives "Finished processing 5 records...", and 0 of 5 gives "Waiting to process 5
        /// records...".
        /// </summary>
        private void UpdateMessage(int recordCount, int processedCount)
        {
            if (recordCount == 0)
            {
                lblMessage.Text = "There are no records to process";
            }
            else if (processedCount == recordCount)
            {
                lblMessage.Text = "Finished processing " + processedCount.ToString() + " records...";
            }
            else if (processedCount > 0)
            {
                lblMessage.Text = "Processed " + processedCount.ToString() + " of " + recordCount.ToString() + " records...";
            }
            else
            {
                lblMessage.Text = "Waiting to process " + recordCount.ToString() + " records...";
            }
            this.Refresh();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MessageAndProgressBar));
            this.lblMessage = new Label();
            this.lblStatus = new Label();
            this.pbStatus = new ProgressBar();
            this.SuspendLayout();
            // 
            // lblMessage
            // 
            resources.ApplyResources(this.lblMessage, "lblMessage");
            this.lblMessage.Name = "lblMessage";
            // 
            // lblStatus
            // 
            resources.ApplyResources(this.lblStatus, "lblStatus");
            this.lblStatus.Name = "lblStatus";
            // 
            // pbStatus
            // 
            resources.ApplyResources(this.pbStatus, "pbStatus");
            this.pbStatus.Name = "pbStatus";
            // 
            // MessageAndProgressBar
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.lblMessage);
            this.Controls.Add(this.lblStatus);
            this.Controls.Add(this.pbStatus);
            this.Name = "MessageAndProgressBar";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
