/*
 * Hosts a ComplexModelControl that fills the window above a bottom strip of buttons. SourceModel
 * passes straight through to that control, so the form keeps no model of its own. Cancel closes
 * the form through its DialogResult or the Escape key. OK closes it only when the control's
 * RunValidation returns true.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.Model;
using ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls;

namespace ZALDETIA.TELDATORDesigner.Controls.Forms
{
    /// <summary>
    /// The dialog around ComplexModelControl (written from its caller, SimpleModelUsageReportControl).
    /// OK closes it only when the edited model passes the control's validation.
    /// </summary>
    public class EditComplexModelForm : Form
    {
        private ComplexModelControl ctlComplexModel;

        public EditComplexModelForm(Icon Icon)
        {
            ctlComplexModel = new ComplexModelControl();
            ctlComplexModel.Dock = DockStyle.Fill;

            FlowLayoutPanel pnlButtons = new FlowLayoutPanel();
            pnlButtons.Dock = DockStyle.Bottom;
            // RightToLeft flow puts the first added button, Cancel, at the right edge, with OK to
            // its left.
            pnlButtons.FlowDirection = FlowDirection.RightToLeft;
            pnlButtons.Height = 32;
            Button btnCancel = new Button();
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            Button btnOK = new Button();
            btnOK.Text = "OK";
            // OK gets no DialogResult of its own, because one set on the button would close the
            // form even when validation fails.
            btnOK.Click += new EventHandler(btnOK_Click);
            pnlButtons.Controls.Add(btnCancel);
            pnlButtons.Controls.Add(btnOK);

            // The Fill control is added before the bottom panel. The later-added panel is
            // therefore docked first, and the control fills only the space above it.
            Controls.Add(ctlComplexModel);
            Controls.Add(pnlButtons);
            CancelButton = btnCancel;
            ClientSize = new Size(650, 580);
            StartPosition = FormStartPosition.CenterParent;
            Text = "Edit Complex Model";
            // "this." is needed because the parameter named Icon hides the form's Icon property.
            this.Icon = Icon;
        }

        public ComplexModel SourceModel
        {
            get { return ctlComplexModel.SourceModel; }
            set { ctlComplexModel.SourceModel = value; }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Only a passing validation sets DialogResult, which ends the modal loop; on failure
            // the dialog stays open for correction.
            if (ctlComplexModel.RunValidation())
                DialogResult = DialogResult.OK;
        }
    }
}
