/*
 * Puts AddConnectionPointControl in a 650 by 450 dialog with OK and Cancel at the bottom. It
 * forwards the kind, the list of components to draw and the new point to that control unchanged.
 * Pressing a button only sets DialogResult. The point the grid edited is read back through
 * NewConnectionPoint once ShowDialog reports OK.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.ConnectionPoint;

namespace ZALDETIA.TELDATORDesigner.Controls.Forms
{
    /// <summary>
    /// The dialog around AddConnectionPointControl (written from its caller, ModelControl).
    /// </summary>
    public class AddConnectionPointForm : Form
    {
        private AddConnectionPointControl ctlAdd;

        public AddConnectionPointForm()
        {
            ctlAdd = new AddConnectionPointControl();
            ctlAdd.Dock = DockStyle.Fill;

            FlowLayoutPanel pnlButtons = new FlowLayoutPanel();
            pnlButtons.Dock = DockStyle.Bottom;
            // Cancel, added first, sits at the right edge and OK follows to its left.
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

            // Docking takes the later-added strip first, so the Fill control gets only what is
            // left above the buttons.
            Controls.Add(ctlAdd);
            Controls.Add(pnlButtons);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(650, 450);
            StartPosition = FormStartPosition.CenterParent;
            Text = "Add Connection Point";
        }

        /// <summary>
        /// Each set builds a new anchor point, so any edits made before it are lost.
        /// </summary>
        public AddConnectionPointControl.NewConnectionPointTypes NewConnectionPointType
        {
            get { return ctlAdd.NewConnectionPointType; }
            set { ctlAdd.NewConnectionPointType = value; }
        }

        public BindingList<WeltaRia.PKLibrary.IComponent> RenderComponents
        {
            get { return ctlAdd.RenderComponents; }
        }

        /// <summary>
        /// The same object the grid edited, so it already carries the user's changes.
        /// </summary>
        public AConnectionPoint NewConnectionPoint
        {
            get { return ctlAdd.NewConnectionPoint; }
        }
    }
}
