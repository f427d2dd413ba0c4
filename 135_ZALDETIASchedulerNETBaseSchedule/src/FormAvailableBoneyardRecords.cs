// The boneyard records a work order could use (opened by the list's Boneyard Match): the remade units kept in the
// boneyard that match the work order's unit, read-only.
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public class FormAvailableBoneyardRecords : System.Windows.Forms.Form
    {
        private readonly ListView lvRecords = new ListView();

        public FormAvailableBoneyardRecords()
        {
            Text = "Available Boneyard Records";
            Size = new Size(600, 360);
            StartPosition = FormStartPosition.CenterParent;
            lvRecords.Name = "lvRecords";
            lvRecords.Dock = DockStyle.Fill;
            lvRecords.View = System.Windows.Forms.View.Details;
            lvRecords.FullRowSelect = true;
            // Close is the AcceptButton and carries DialogResult.OK, so Enter or a click closes
            // the window; nothing is written back.
            Button btnClose = new Button { Text = "Close", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
            Controls.Add(lvRecords);
            Controls.Add(btnClose);
            AcceptButton = btnClose;
        }

        /// <summary>
        /// Rebuilds the columns and rows from whatever DataTable GetAvailableBoneyardRecords
        /// returns, one 110-pixel column per DataColumn. The layout follows the query's columns,
        /// and calling this again replaces the earlier content.
        /// </summary>
        public void Initialize(BaseDataAccess oDataAccess, int workOrderID)
        {
            DataTable records = oDataAccess.GetAvailableBoneyardRecords(workOrderID);
            lvRecords.Columns.Clear();
            lvRecords.Items.Clear();
            foreach (DataColumn column in records.Columns)
                lvRecords.Columns.Add(column.ColumnName, 110);
            foreach (DataRow row in records.Rows)
                lvRecords.Items.Add(new ListViewItem(Array.ConvertAll(row.ItemArray, Convert.ToString)));
        }
    }
}
