// AddEditShipment, used by AdvancedShippingControl's New and Edit Shipment: the shipment's editor (AddEditShipmentControl,
// which knows this form by its name) in a dialog; OK saves the shipment.
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class AddEditShipment : Form
    {
        /// <summary>
        /// The editor holding the shipment's fields. It fills the form, and both ShipmentObj and
        /// Save read the shipment back from it.
        /// </summary>
        private readonly AddEditShipmentControl addEditShipmentControl1 = new AddEditShipmentControl();
        /// <summary>
        /// Set by Initialize and used by Save to store the shipment, so Initialize must run before
        /// OK is clicked.
        /// </summary>
        private BaseDataAccess m_oDataAccess;

        public AddEditShipment()
        {
            this.Name = "AddEditShipment";
            this.Text = "Shipment";
            this.StartPosition = FormStartPosition.CenterParent;
            this.ClientSize = new System.Drawing.Size(700, 520);
            addEditShipmentControl1.Dock = DockStyle.Fill;
            Panel panelButtons = new Panel();
            panelButtons.Dock = DockStyle.Bottom;
            panelButtons.Height = 32;
            Button btnOK = new Button();
            btnOK.Name = "btnOK";
            btnOK.Text = "OK";
            btnOK.SetBounds(536, 4, 75, 23);
            // OK has no DialogResult of its own. The form closes only when Save sets OK, so inputs
            // the editor rejects keep the dialog open.
            btnOK.Click += delegate { Save(); };
            Button btnCancel = new Button();
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.SetBounds(617, 4, 75, 23);
            panelButtons.Controls.AddRange(new Control[] { btnOK, btnCancel });
            // The editor is added before the button panel. Docking runs from the last-added
            // control, so the bottom panel takes its 32 pixels first and the Fill editor gets the
            // space above it.
            this.Controls.Add(addEditShipmentControl1);
            this.Controls.Add(panelButtons);
            this.CancelButton = btnCancel;
        }

        public void Initialize(clsApplicationObject clsAppObject, BaseDataAccess dataAccess, SchedulerConfiguration config, Shipment shipment, bool isEdit)
        {
            m_oDataAccess = dataAccess;
            // Here isEdit only picks the caption; the editor also gets the flag, along with the
            // shipment and data access.
            this.Text = isEdit ? "Edit Shipment" : "New Shipment";
            addEditShipmentControl1.Initialize(clsAppObject, dataAccess, config, shipment, isEdit, true);
        }

        public Shipment ShipmentObj
        {
            get { return addEditShipmentControl1.ShipmentObj; }
        }

        /// <summary>The inputs are checked and taken by the control; a shipment they pass is stored.</summary>
        private void Save()
        {
            if (!addEditShipmentControl1.SaveInputs())
                return;
            // Reached only when SaveInputs returned true, and the dialog result is set only after
            // the shipment was stored.
            m_oDataAccess.AddSmartShipment(addEditShipmentControl1.ShipmentObj);
            this.DialogResult = DialogResult.OK;
        }
    }
}
