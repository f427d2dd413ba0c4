// The items below their reorder point (opened by the main control's completion): the report the completion wrote to its
// file, shown read-only.
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public class FormReportBelowReorderPoint : System.Windows.Forms.Form
    {
        private readonly TextBox txtReport = new TextBox();

        public FormReportBelowReorderPoint()
        {
            Text = "Items Below Reorder Point";
            Size = new Size(640, 420);
            StartPosition = FormStartPosition.CenterParent;
            txtReport.Multiline = true;
            txtReport.ReadOnly = true;
            txtReport.ScrollBars = ScrollBars.Both;
            txtReport.Dock = DockStyle.Fill;
            Button btnClose = new Button { Text = "Close", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
            Controls.Add(txtReport);
            Controls.Add(btnClose);
            AcceptButton = btnClose;
        }

        public void Initialize(string reportFile, BaseDataAccess oDataAccess)
        {
            txtReport.Text = File.ReadAllText(reportFile);
        }
    }
}
