/*
 * The caller adds every parameter with AddParameter, ticking those already assigned, then shows
 * the form as a dialog and, on OK, reads the ticked set back through GetAssignedParameters. Enter
 * and Escape act as OK and Cancel through AcceptButton and CancelButton.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    /// <summary>
    /// Lists parameters with a tick for each one assigned to a drawing parametric; the ticked ones
    /// are the assignment the caller saves on OK.
    /// </summary>
    public class DrawingParametricToParameterForm : Form
    {
        /// <summary>
        /// Shows each item's Name property; CheckOnClick makes a single click toggle the tick.
        /// </summary>
        private readonly CheckedListBox clbParameters = new CheckedListBox { Dock = DockStyle.Fill, DisplayMember = "Name", CheckOnClick = true };
        private readonly Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Right };
        private readonly Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };

        public DrawingParametricToParameterForm()
        {
            Panel pnlButtons = new Panel { Dock = DockStyle.Bottom, Height = 30 };
            pnlButtons.Controls.Add(this.btnOK);
            pnlButtons.Controls.Add(this.btnCancel);
            this.Controls.Add(this.clbParameters);
            this.Controls.Add(pnlButtons);
            this.Text = "Parameter Assignments";
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
        }

        public void AddParameter(ADrawingParametricParameter Parameter, bool Assigned)
        {
            // Stores the parameter object itself, so GetAssignedParameters hands back the same
            // instances the caller added.
            this.clbParameters.Items.Add(Parameter, Assigned);
        }

        public List<ADrawingParametricParameter> GetAssignedParameters()
        {
            List<ADrawingParametricParameter> oAssigned = new List<ADrawingParametricParameter>();
            // Ticked items come in list order; the result is an empty list, not null, when nothing
            // is ticked.
            foreach (ADrawingParametricParameter oParameter in this.clbParameters.CheckedItems)
            {
                oAssigned.Add(oParameter);
            }
            return oAssigned;
        }
    }
}
