/*
 * Wraps AddComponentControl in a 650 by 450 dialog with OK and Cancel on a strip along the bottom.
 * It passes the kind, the render list and the new component straight through to the control. The
 * buttons only set DialogResult, so the caller reads NewComponent after ShowDialog returns OK.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.Component;

namespace ZALDETIA.TELDATORDesigner.Controls.Forms
{
    /// <summary>
    /// The dialog around AddComponentControl (written from its caller, ModelControl).
    /// </summary>
    public class AddComponentForm : Form
    {
        private AddComponentControl ctlAdd;

        public AddComponentForm()
        {
            ctlAdd = new AddComponentControl();
            ctlAdd.Dock = DockStyle.Fill;

            FlowLayoutPanel pnlButtons = new FlowLayoutPanel();
            pnlButtons.Dock = DockStyle.Bottom;
            // Right-to-left flow puts Cancel, added first, at the right edge, with OK to its left.
            pnlButtons.FlowDirection = FlowDirection.RightToLeft;
            pnlButtons.Height = 32;
            Button btnCancel = new Button();
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            Button btnOK = new Button();
            btnOK.Text = "OK";
            btnOK.DialogResult = DialogResult.OK;
            pnlButtons.Controls.Add(btnCancel);
            pnlButtons.Controls.Add(btnOK);

            // The button strip is added last and so is docked first, which leaves the Fill control
            // the space above it.
            Controls.Add(ctlAdd);
            Controls.Add(pnlButtons);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(650, 450);
            StartPosition = FormStartPosition.CenterParent;
            Text = "Add Component";
        }

        /// <summary>
        /// Setting this replaces the component in the control, so set it before the dialog is
        /// shown, not after the user has edited.
        /// </summary>
        public AddComponentControl.NewComponentTypes NewComponentType
        {
            get { return ctlAdd.NewComponentType; }
            set { ctlAdd.NewComponentType = value; }
        }

        public BindingList<WeltaRia.PKLibrary.IComponent> RenderComponents
        {
            get { return ctlAdd.RenderComponents; }
        }

        public AComponent NewComponent
        {
            get { return ctlAdd.NewComponent; }
        }
    }
}
