// The errors of the selected batches (opened by the batch tab's View Errors): each batch's recorded release errors,
// listed read-only.
using System;
using System.Collections;
using System.Data;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    /// <summary>
    /// Initialize fills the list with every error of every given batch. The form only displays them
    /// and returns OK when closed.
    /// </summary>
    public class FormViewBatchErrors : System.Windows.Forms.Form
    {
        private System.Windows.Forms.ListView lvErrors;
        private System.Windows.Forms.Button btnClose;

        public FormViewBatchErrors()
        {
            lvErrors = new ListView();
            lvErrors.Name = "lvErrors";
            lvErrors.Dock = DockStyle.Fill;
            lvErrors.View = System.Windows.Forms.View.Details;
            lvErrors.FullRowSelect = true;
            // The column order matches the three fields Initialize puts in each row: Name,
            // DateAdded and ErrorMessage.
            lvErrors.Columns.Add("Batch", 120);
            lvErrors.Columns.Add("Date", 140);
            lvErrors.Columns.Add("Error", 400);
            btnClose = new Button();
            btnClose.Text = "Close";
            btnClose.Dock = DockStyle.Bottom;
            btnClose.DialogResult = DialogResult.OK;
            Controls.Add(lvErrors);
            Controls.Add(btnClose);
            // Enter closes the form, since Close is also the accept button.
            AcceptButton = btnClose;
            Text = "Batch Errors";
            Size = new System.Drawing.Size(700, 400);
        }

        /// <summary>Lists the errors of each batch ID in batchIDs.</summary>
        public void Initialize(BaseDataAccess oDataAccess, ArrayList batchIDs)
        {
            // Cleared first so that a repeated call does not add rows twice.
            lvErrors.Items.Clear();
            // Rows are appended batch by batch in the list's order. Each ID goes to GetBatchErrors
            // as its ToString text, and an empty list leaves the view empty.
            foreach (object batchID in batchIDs)
            {
                foreach (DataRow row in oDataAccess.GetBatchErrors(batchID.ToString()).Rows)
                {
                    // Convert.ToString turns DBNull fields into empty text.
                    lvErrors.Items.Add(new ListViewItem(new string[] { Convert.ToString(row["Name"]),
                        Convert.ToString(row["DateAdded"]), Convert.ToString(row["ErrorMessage"]) }));
                }
            }
        }
    }
}
