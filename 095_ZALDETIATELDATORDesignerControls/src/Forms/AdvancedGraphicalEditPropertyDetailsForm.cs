/*
 * Shows one PropertyGrid over the Value of every pair in SourceProperties at once, with OK and
 * Cancel buttons that only set DialogResult. The grid changes those objects directly and the form
 * never touches the keys, so pairing edits with their originals is left to the caller. Pairs must
 * be added before the form loads, because the grid is filled once in OnLoad.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore;

namespace ZALDETIA.TELDATORDesigner.Controls.Forms
{
    /// <summary>
    /// Edits the details of one or more elements (written from its caller, ModelControl). Each pair
    /// holds the element and the copy that is edited; the caller puts the copies in place on OK.
    /// </summary>
    public class AdvancedGraphicalEditPropertyDetailsForm : Form
    {
        /// <summary>
        /// Created once and exposed through SourceProperties, so callers add their pairs to this
        /// same list.
        /// </summary>
        private List<KeyValuePair<AEDMLElement, AEDMLElement>> lstSourceProperties = new List<KeyValuePair<AEDMLElement, AEDMLElement>>();
        private PropertyGrid pgDetails;
        private Button btnOK;
        private Button btnCancel;

        public AdvancedGraphicalEditPropertyDetailsForm()
        {
            pgDetails = new PropertyGrid();
            pgDetails.Dock = DockStyle.Fill;

            FlowLayoutPanel pnlButtons = new FlowLayoutPanel();
            pnlButtons.Dock = DockStyle.Bottom;
            pnlButtons.FlowDirection = FlowDirection.RightToLeft;
            pnlButtons.Height = 32;
            btnCancel = new Button();
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnOK = new Button();
            btnOK.Text = "OK";
            btnOK.DialogResult = DialogResult.OK;
            pnlButtons.Controls.Add(btnCancel);
            pnlButtons.Controls.Add(btnOK);

            Controls.Add(pgDetails);
            Controls.Add(pnlButtons);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(400, 450);
            StartPosition = FormStartPosition.CenterParent;
            Text = "Edit Details";
        }

        public List<KeyValuePair<AEDMLElement, AEDMLElement>> SourceProperties
        {
            get { return lstSourceProperties; }
        }

        protected override void OnLoad(EventArgs e)
        {
            // Only the Values go to the grid. With several objects selected, the grid shows just
            // the properties they share and applies a change to all of them. An empty list leaves
            // the grid blank.
            List<object> lstEdited = new List<object>();
            foreach (KeyValuePair<AEDMLElement, AEDMLElement> kvp in lstSourceProperties)
                lstEdited.Add(kvp.Value);
            pgDetails.SelectedObjects = lstEdited.ToArray();

            base.OnLoad(e);
        }
    }
}
