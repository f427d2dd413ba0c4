// The machines to send work to (opened by the main control's Run Machines): the schedule's machines, every other row in
// the alternate colour, the checked ones handed back on OK.
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    /// <summary>
    /// Shows the machines as checkable rows with each MachineSchedule kept in its item's Tag. The
    /// checked Tags are handed back, so callers get the same objects they passed in.
    /// </summary>
    public class FormSelectMachines : System.Windows.Forms.Form
    {
        private readonly ListView lvMachines = new ListView();

        public FormSelectMachines()
        {
            Text = "Select Machines";
            Size = new Size(360, 340);
            StartPosition = FormStartPosition.CenterParent;
            lvMachines.Name = "lvMachines";
            lvMachines.Dock = DockStyle.Fill;
            lvMachines.CheckBoxes = true;
            lvMachines.View = System.Windows.Forms.View.Details;
            lvMachines.Columns.Add("Machine", 300);
            Panel pnlButtons = new Panel { Dock = DockStyle.Bottom, Height = 34 };
            Button btnOK = new Button { Text = "OK", Name = "btnOK", DialogResult = DialogResult.OK, Left = 176, Top = 5 };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 258, Top = 5 };
            pnlButtons.Controls.Add(btnOK);
            pnlButtons.Controls.Add(btnCancel);
            Controls.Add(lvMachines);
            Controls.Add(pnlButtons);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        /// <summary>
        /// Every item in machines must be a MachineSchedule or the cast throws. The list is cleared
        /// first, so calling this again replaces the rows.
        /// </summary>
        public void Initialize(ArrayList machines, Color alternateRowColor, Icon icon)
        {
            Icon = icon;
            lvMachines.Items.Clear();
            for (int i = 0; i < machines.Count; i++)
            {
                MachineSchedule machine = (MachineSchedule)machines[i];
                ListViewItem item = new ListViewItem(machine.MachineName) { Tag = machine };
                // Odd indexes take the alternate colour. Rows 1, 3 and 5 (second, fourth, sixth)
                // are shaded, and row 0 keeps the default.
                if (i % 2 == 1)
                    item.BackColor = alternateRowColor;
                lvMachines.Items.Add(item);
            }
        }

        /// <summary>The checked machines (MachineSchedule), in list order.</summary>
        public ArrayList SelectedMachines
        {
            // Built fresh on each read from the check state. Nothing is checked at first, so OK
            // with no ticks gives an empty list, not null.
            get
            {
                ArrayList machines = new ArrayList();
                foreach (ListViewItem item in lvMachines.Items)
                    if (item.Checked)
                        machines.Add(item.Tag);
                return machines;
            }
        }
    }
}
