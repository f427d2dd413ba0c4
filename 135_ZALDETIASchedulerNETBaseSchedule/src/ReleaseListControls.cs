// PaperworkRelease, MachineRelease, LabelRelease, CutListRelease: the tabs of ReleaseToWIPControl. Each lists what a
// release to WIP can put out (reports, or the schedule's machines) with a check box a row, the row's Tag the report or
// machine, and answers the checked ones.
using System;
using System.Collections;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    /// <summary>The list the four release tabs share: one checked row an item, View and Print buttons for reports.</summary>
    public class ReleaseListControl : UserControl
    {
        private readonly ListView m_lvDetail = new ListView();
        /// <summary>The View and Print buttons (the reports' tabs have them, the machines' not).</summary>
        protected readonly Panel m_pnlButtons = new Panel();

        public event ItemCheckEventHandler ItemCheck;
        public event EventHandler ViewPaperwork;
        public event EventHandler PrintPaperwork;

        public ReleaseListControl()
        {
            m_lvDetail.CheckBoxes = true;
            m_lvDetail.FullRowSelect = true;
            m_lvDetail.View = System.Windows.Forms.View.Details;
            m_lvDetail.Dock = DockStyle.Fill;
            m_lvDetail.Columns.Add("Name", 200);
            m_lvDetail.Columns.Add("Printer", 150);
            m_lvDetail.Columns.Add("Quantity", 70);
            m_lvDetail.ItemCheck += delegate (object sender, ItemCheckEventArgs e) { if (ItemCheck != null) ItemCheck(this, e); };
            m_pnlButtons.Dock = DockStyle.Bottom;
            m_pnlButtons.Height = 30;
            Button btnView = new Button { Text = "View", Left = 4, Top = 3 };
            btnView.Click += delegate { if (ViewPaperwork != null) ViewPaperwork(this, EventArgs.Empty); };
            Button btnPrint = new Button { Text = "Print", Left = 84, Top = 3 };
            btnPrint.Click += delegate { if (PrintPaperwork != null) PrintPaperwork(this, EventArgs.Empty); };
            m_pnlButtons.Controls.Add(btnView);
            m_pnlButtons.Controls.Add(btnPrint);
            Controls.Add(m_lvDetail);
            Controls.Add(m_pnlButtons);
        }

        public ListView ListDetail
        {
            get { return m_lvDetail; }
        }

        /// <summary>Whether a linked check in another tab leaves this tab's own links alone.</summary>
        public bool SkipAction { get; set; }

        /// <summary>Lists the items: reports by name, printer and quantity, machines by name.</summary>
        public void Initialize(ArrayList items)
        {
            m_lvDetail.BeginUpdate();
            m_lvDetail.Items.Clear();
            foreach (object item in items)
            {
                IActiveReport report = item as IActiveReport;
                ListViewItem lvi = new ListViewItem(report != null ? report.Name : ((MachineSchedule)item).MachineName);
                lvi.Tag = item;
                if (report != null)
                {
                    lvi.SubItems.Add(report.PrinterName);
                    lvi.SubItems.Add(report.QuantityToPrint.ToString());
                }
                m_lvDetail.Items.Add(lvi);
            }
            m_lvDetail.EndUpdate();
        }

        /// <summary>The Tags of the checked rows, in list order.</summary>
        protected ArrayList GetChecked()
        {
            ArrayList checkedItems = new ArrayList();
            foreach (ListViewItem lvi in m_lvDetail.Items)
                if (lvi.Checked)
                    checkedItems.Add(lvi.Tag);
            return checkedItems;
        }

        /// <summary>Whether anything is to be released: some row is checked.</summary>
        protected bool AnyChecked
        {
            get { return m_lvDetail.CheckedItems.Count > 0; }
        }

        protected void CheckAll(bool isChecked)
        {
            foreach (ListViewItem lvi in m_lvDetail.Items)
                lvi.Checked = isChecked;
        }
    }

    public class PaperworkRelease : ReleaseListControl
    {
        public ArrayList GetCheckedPaperwork() { return GetChecked(); }
        public bool ReleasePaperwork { get { return AnyChecked; } }
        public void CheckAllPaperwork(bool isChecked) { CheckAll(isChecked); }
    }

    public class MachineRelease : ReleaseListControl
    {
        public MachineRelease()
        {
            m_pnlButtons.Visible = false;
        }

        public ArrayList GetCheckedMachines() { return GetChecked(); }
        public bool ReleaseMachine { get { return AnyChecked; } }
        public void CheckAllMachine(bool isChecked) { CheckAll(isChecked); }
    }

    public class LabelRelease : ReleaseListControl
    {
        public ArrayList GetCheckedLabels() { return GetChecked(); }
        public bool ReleaseLabel { get { return AnyChecked; } }
        public void CheckAllLabel(bool isChecked) { CheckAll(isChecked); }
    }

    public class CutListRelease : ReleaseListControl
    {
        public ArrayList GetCheckedCutLists() { return GetChecked(); }
        public bool ReleaseCutList { get { return AnyChecked; } }
        public void CheckAllLabel(bool isChecked) { CheckAll(isChecked); }
    }
}
