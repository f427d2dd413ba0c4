// The schedule to add or move items to (opened by the main control's Add To Schedule and Move): the schedules but the
// current one, the chosen one handed back on OK.
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public class FormListSchedules : System.Windows.Forms.Form
    {
        private readonly ListBox lstSchedules = new ListBox();

        /// <summary>
        /// Every schedule except the one whose ScheduleID equals currentScheduleID is listed, so
        /// the current schedule can't be chosen. The MasterSchedule objects themselves are the list
        /// items, shown through DisplayMember by their Name.
        /// </summary>
        public FormListSchedules(Icon icon, MasterScheduleList schedules, int currentScheduleID)
        {
            Icon = icon;
            Text = "Schedules";
            Size = new Size(320, 360);
            StartPosition = FormStartPosition.CenterParent;
            lstSchedules.Name = "lstSchedules";
            lstSchedules.Dock = DockStyle.Fill;
            lstSchedules.DisplayMember = "Name";
            foreach (MasterSchedule schedule in schedules)
                if (schedule.ScheduleID != currentScheduleID)
                    lstSchedules.Items.Add(schedule);
            Panel pnlButtons = new Panel { Dock = DockStyle.Bottom, Height = 34 };
            Button btnOK = new Button { Text = "OK", Name = "btnOK", DialogResult = DialogResult.OK, Left = 136, Top = 5 };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 218, Top = 5 };
            // OK starts disabled and is enabled only while an item is selected, so OK can only be
            // pressed with a schedule chosen. If schedules holds only the current one, the list is
            // empty and only Cancel works.
            lstSchedules.SelectedIndexChanged += delegate { btnOK.Enabled = lstSchedules.SelectedItem != null; };
            btnOK.Enabled = false;
            pnlButtons.Controls.Add(btnOK);
            pnlButtons.Controls.Add(btnCancel);
            Controls.Add(lstSchedules);
            Controls.Add(pnlButtons);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        public MasterSchedule SelectedSchedule
        {
            // The cast yields null when nothing is selected, for example after Cancel with no
            // choice.
            get { return (MasterSchedule)lstSchedules.SelectedItem; }
        }
    }
}
