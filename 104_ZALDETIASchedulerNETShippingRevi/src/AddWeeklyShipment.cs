// AddWeeklyShipment, used by AdvancedShippingControl's Create Weekly Shipments: a weekly shipment (062's WeeklyShipment:
// a name, its ship and load days) made a shipment of the chosen week.
using System;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class AddWeeklyShipment : Form
    {
        private readonly TextBox txtName = new TextBox();
        private readonly DateTimePicker dtWeek = new DateTimePicker();
        private readonly ComboBox cboShipDay = new ComboBox();
        private readonly ComboBox cboLoadDay = new ComboBox();
        /// <summary>
        /// Set by Initialize and used by Save for the shipment number and the store, so Initialize
        /// must come first.
        /// </summary>
        private BaseDataAccess m_oDataAccess;

        public AddWeeklyShipment()
        {
            this.Text = "Create Weekly Shipments";
            this.StartPosition = FormStartPosition.CenterParent;
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.ClientSize = new System.Drawing.Size(300, 160);
            txtName.Name = "txtName";
            dtWeek.Name = "dtWeek";
            cboShipDay.Name = "cboShipDay";
            cboLoadDay.Name = "cboLoadDay";
            string[] labels = { "Name", "Week of", "Ship day", "Load day" };
            Control[] inputs = { txtName, dtWeek, cboShipDay, cboLoadDay };
            foreach (ComboBox cbo in new ComboBox[] { cboShipDay, cboLoadDay })
            {
                cbo.DropDownStyle = ComboBoxStyle.DropDownList;
                // Days are listed in DayOfWeek order, Sunday first, so an item's index equals its
                // DayOfWeek value.
                cbo.Items.AddRange(Enum.GetNames(typeof(DayOfWeek)));
                // Both lists default to Monday, index 1.
                cbo.SelectedIndex = (int)DayOfWeek.Monday;
            }
            for (int i = 0; i < inputs.Length; i++)
            {
                Label label = new Label();
                label.Text = labels[i];
                // Each row sits 28 pixels below the last; labels sit 2 pixels below their inputs
                // so the text lines up.
                label.SetBounds(8, 10 + i * 28, 80, 20);
                inputs[i].SetBounds(92, 8 + i * 28, 200, 20);
                this.Controls.Add(label);
                this.Controls.Add(inputs[i]);
            }
            Button btnOK = new Button();
            btnOK.Name = "btnOK";
            btnOK.Text = "OK";
            btnOK.SetBounds(136, 128, 75, 23);
            // OK closes the dialog only through Save setting the result.
            btnOK.Click += delegate { Save(); };
            Button btnCancel = new Button();
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.SetBounds(217, 128, 75, 23);
            this.Controls.AddRange(new Control[] { btnOK, btnCancel });
            this.CancelButton = btnCancel;
        }

        public void Initialize(BaseDataAccess dataAccess, SchedulerConfiguration config)
        {
            m_oDataAccess = dataAccess;
        }

        /// <summary>The shipment of the week that holds the chosen date (weeks start on Sunday), on the weekly days.</summary>
        private void Save()
        {
            WeeklyShipment oWeekly = new WeeklyShipment();
            oWeekly.Name = txtName.Text.Trim();
            // SelectedIndex is stored as the day's offset from Sunday; for example, Wednesday is
            // 3.
            oWeekly.ShipDay = cboShipDay.SelectedIndex;
            oWeekly.LoadDay = cboLoadDay.SelectedIndex;
            oWeekly.CreationDate = DateTime.Now;
            // DayOfWeek counts Sunday as 0, so subtracting it lands on that week's Sunday: a
            // Thursday (4) goes back 4 days. Date drops the time of day first.
            DateTime dtWeekStart = dtWeek.Value.Date.AddDays(-(int)dtWeek.Value.DayOfWeek);

            Shipment oShipment = new Shipment();
            // A new number is taken from the data access each time a weekly shipment is created.
            oShipment.ShipmentNumber = m_oDataAccess.GetNextShipmentNumber();
            // A blank name becomes "Week of" followed by that Sunday's short date.
            oShipment.Name = oWeekly.Name.Length > 0 ? oWeekly.Name : "Week of " + dtWeekStart.ToShortDateString();
            oShipment.CreationDate = oWeekly.CreationDate;
            // Ship and load dates are the Sunday plus the day offsets: Monday gives Sunday + 1,
            // and Saturday gives Sunday + 6. A load day later than the ship day therefore gives a
            // load date after the ship date.
            oShipment.ShipDate = dtWeekStart.AddDays(oWeekly.ShipDay);
            oShipment.LoadDate = dtWeekStart.AddDays(oWeekly.LoadDay);
            m_oDataAccess.AddSmartShipment(oShipment);
            this.DialogResult = DialogResult.OK;
        }
    }
}
