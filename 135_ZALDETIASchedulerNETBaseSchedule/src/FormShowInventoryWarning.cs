// The inventory warnings of a release (opened by the main control's release to WIP): the parts the assemblies to
// release need (stored under the session key) that inventory does not cover; OK goes on with the release, Cancel stops
// it.
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    /// <summary>
    /// Initialize fills the list. WarningsFound then tells the caller whether any row came back,
    /// and the dialog result says whether to continue.
    /// </summary>
    public class FormShowInventoryWarning : System.Windows.Forms.Form
    {
        private readonly ListView lvWarnings = new ListView();

        public FormShowInventoryWarning()
        {
            Text = "Inventory Warnings";
            Size = new Size(600, 360);
            StartPosition = FormStartPosition.CenterParent;
            lvWarnings.Name = "lvWarnings";
            lvWarnings.Dock = DockStyle.Fill;
            lvWarnings.View = System.Windows.Forms.View.Details;
            lvWarnings.FullRowSelect = true;
            // These four columns, in this order, match the four fields Initialize puts in each
            // row.
            foreach (string column in new[] { "Part", "Description", "Needed", "On Hand" })
                lvWarnings.Columns.Add(column, 130);
            Panel pnlButtons = new Panel { Dock = DockStyle.Bottom, Height = 34 };
            pnlButtons.Controls.Add(new Label { Text = "Release anyway?", Left = 8, Top = 10, Width = 200 });
            Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 416, Top = 5 };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 498, Top = 5 };
            pnlButtons.Controls.Add(btnOK);
            pnlButtons.Controls.Add(btnCancel);
            // The fill list is added before the bottom panel, so the panel is docked first and the
            // list takes only the space left above it.
            Controls.Add(lvWarnings);
            Controls.Add(pnlButtons);
            CancelButton = btnCancel;
        }

        public clsApplicationObject AppObject { get; set; }

        /// <summary>Whether some part is short.</summary>
        public bool WarningsFound
        {
            // False before Initialize runs and whenever the lookup returned no rows.
            get { return lvWarnings.Items.Count > 0; }
        }

        public void Initialize(string sessionKey, SchedulerConfiguration oConfig, BaseDataAccess oDataAccess, int scheduleID, clsApplicationObject clsAppObject)
        {
            AppObject = clsAppObject;
            // Clearing first lets Initialize run again without doubling the rows.
            lvWarnings.Items.Clear();
            // One item is added per returned row. Convert.ToString turns a DBNull field into empty
            // text, and a missing column name makes the row indexer throw.
            foreach (DataRow row in oDataAccess.GetInventoryWarnings(sessionKey, scheduleID).Rows)
                lvWarnings.Items.Add(new ListViewItem(new[] { Convert.ToString(row["Code"]), Convert.ToString(row["Description"]),
                    Convert.ToString(row["Needed"]), Convert.ToString(row["OnHand"]) }));
        }
    }
}
