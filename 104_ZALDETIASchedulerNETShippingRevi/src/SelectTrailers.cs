// SelectTrailers, used by ShipmentTrailer's Choose Trailer: the trucks the data access holds, one of which the user
// picks for the shipment.
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class SelectTrailers : Form
    {
        private ListBox lbTrucks;
        private Button btnOK;
        private Button btnCancel;

        public SelectTrailers()
        {
            Text = "Select Trailer";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(320, 260);
            lbTrucks = new ListBox { Name = "lbTrucks", Left = 8, Top = 8, Width = 304, Height = 208, DisplayMember = "Name" };
            btnOK = new Button { Name = "btnOK", Text = "OK", Left = 156, Top = 226, Width = 75, DialogResult = DialogResult.OK };
            btnCancel = new Button { Name = "btnCancel", Text = "Cancel", Left = 237, Top = 226, Width = 75, DialogResult = DialogResult.Cancel };
            lbTrucks.DoubleClick += (sender, e) => { if (SelectedTruck != null) DialogResult = DialogResult.OK; };
            Controls.AddRange(new Control[] { lbTrucks, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        /// <summary>Lists the trucks of every branch.</summary>
        public void Initialize(BaseDataAccess dataAccess)
        {
            lbTrucks.Items.Clear();
            foreach (Truck truck in dataAccess.GetAllTrucks(string.Empty))
            {
                lbTrucks.Items.Add(truck);
            }
        }

        /// <summary>The truck picked; null when none is.</summary>
        public Truck SelectedTruck
        {
            get { return lbTrucks.SelectedItem as Truck; }
        }
    }
}
