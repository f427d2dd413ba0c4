// The purchased parts of the selected items (opened by the main control's View Purchased Parts): each part with its
// work order, job, line item and quantities, read-only.
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public class FormViewPurchasedParts : System.Windows.Forms.Form
    {
        public FormViewPurchasedParts(PartList parts)
        {
            Text = "Purchased Parts";
            Size = new Size(720, 420);
            StartPosition = FormStartPosition.CenterParent;
            ListView lvParts = new ListView { Name = "lvParts", Dock = DockStyle.Fill, View = System.Windows.Forms.View.Details, FullRowSelect = true };
            foreach (string column in new[] { "Work Order", "Part", "Job", "Line Item", "Quantity", "Available" })
                lvParts.Columns.Add(column, 110);
            foreach (Part part in parts)
                lvParts.Items.Add(new ListViewItem(new[] { part.WorkOrderNumber, part.Code, part.JobName, part.LINumber, part.Value.ToString(),
                    part.AvailablePartQty.ToString() }));
            Button btnClose = new Button { Text = "Close", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
            Controls.Add(lvParts);
            Controls.Add(btnClose);
            AcceptButton = btnClose;
        }
    }
}
