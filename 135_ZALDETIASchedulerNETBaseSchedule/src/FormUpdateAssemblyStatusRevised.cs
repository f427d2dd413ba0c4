// The status of scanned assemblies (opened by the main control's Scan Barcode): each sequence number scanned is set to
// the chosen status on its schedules; those not found are listed so.
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    /// <summary>
    /// Initialize must run before the first scan, because Scan calls through the data access it
    /// stores. The form then stays open for any number of scans until Close.
    /// </summary>
    public class FormUpdateAssemblyStatusRevised : System.Windows.Forms.Form
    {
        private readonly TextBox txtBarcode = new TextBox();
        private readonly ComboBox cbxStatus = new ComboBox();
        private readonly ListBox lstScanned = new ListBox();
        private BaseDataAccess m_oDataAccess;

        public FormUpdateAssemblyStatusRevised()
        {
            Text = "Update Assembly Status";
            Size = new Size(420, 360);
            StartPosition = FormStartPosition.CenterParent;
            Panel pnlTop = new Panel { Dock = DockStyle.Top, Height = 64 };
            pnlTop.Controls.Add(new Label { Text = "Status", Left = 8, Top = 10, Width = 80 });
            cbxStatus.SetBounds(96, 6, 200, 20);
            cbxStatus.DropDownStyle = ComboBoxStyle.DropDownList;
            // The combo holds the enum values themselves, so Scan can cast SelectedItem straight
            // back. Index 1 makes WIP the starting choice, and DropDownList keeps typed text out.
            cbxStatus.Items.AddRange(new object[] { AssemblyStatus.Pending, AssemblyStatus.WIP, AssemblyStatus.Complete });
            cbxStatus.SelectedIndex = 1;
            pnlTop.Controls.Add(cbxStatus);
            pnlTop.Controls.Add(new Label { Text = "Barcode", Left = 8, Top = 38, Width = 80 });
            txtBarcode.Name = "txtBarcode";
            txtBarcode.SetBounds(96, 34, 200, 20);
            pnlTop.Controls.Add(txtBarcode);
            Button btnScan = new Button { Text = "Update", Name = "btnScan", Left = 304, Top = 32 };
            btnScan.Click += delegate { Scan(); };
            pnlTop.Controls.Add(btnScan);
            lstScanned.Name = "lstScanned";
            lstScanned.Dock = DockStyle.Fill;
            Button btnClose = new Button { Text = "Close", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
            // Because they are added after the fill list, the top panel and the Close button are
            // docked first, so the list takes the space between them.
            Controls.Add(lstScanned);
            Controls.Add(pnlTop);
            Controls.Add(btnClose);
            // Enter in the barcode box presses Update, so a scanner that ends each code with Enter
            // updates without a click.
            AcceptButton = btnScan;
        }

        public void Initialize(BaseDataAccess oDataAccess, SchedulerConfiguration oConfig, clsApplicationObject clsAppObject)
        {
            m_oDataAccess = oDataAccess;
        }

        private void Scan()
        {
            // Surrounding whitespace is dropped, and a blank scan returns at once with nothing
            // written or listed.
            string barcode = txtBarcode.Text.Trim();
            if (barcode.Length == 0)
                return;
            AssemblyStatus status = (AssemblyStatus)cbxStatus.SelectedItem;
            // The newest result goes on top. The data call's true or false picks the text, for
            // example '1042: WIP' or '1042: not found'.
            lstScanned.Items.Insert(0, barcode + (m_oDataAccess.UpdateAssemblyStatus(barcode, status) ? ": " + status : ": not found"));
            // Clearing and refocusing leave the box ready for the next scan.
            txtBarcode.Clear();
            txtBarcode.Focus();
        }
    }
}
