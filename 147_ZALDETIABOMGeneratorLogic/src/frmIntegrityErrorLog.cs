/*
 * Lists integrity errors in a scrolling flow panel, one IntegrityErrorItem per error, above Retry
 * and Cancel buttons. Each button's DialogResult ends a modal ShowDialog with that result, for the
 * caller to act on. The AdvancedHelperClass given to the constructor is kept and passed to every
 * item built when AssignedErrors is set.
 */
using System;
using System.Windows.Forms;

namespace ZALDETIA.BOMGenerator.Logic
{
    /// <summary>
    /// Lists the errors of the system integrity check, one IntegrityErrorItem each (double-click
    /// one to mend it); Retry checks again, Cancel goes on with the errors.
    /// </summary>
    public class frmIntegrityErrorLog : Form
    {
        private AdvancedHelperClass AHC;
        private IntegrityErrorList oAssignedErrors;
        private FlowLayoutPanel pnlErrors = new FlowLayoutPanel();
        private Button btnRetry = new Button();
        private Button btnCancel = new Button();

        public frmIntegrityErrorLog(AdvancedHelperClass NewAHC)
        {
            AHC = NewAHC;
            Text = "Integrity Errors";
            ClientSize = new System.Drawing.Size(410, 300);
            pnlErrors.SetBounds(0, 0, 410, 265);
            pnlErrors.AutoScroll = true;
            btnRetry.SetBounds(248, 270, 75, 23);
            btnRetry.Text = "Retry";
            btnRetry.DialogResult = DialogResult.Retry;
            btnCancel.SetBounds(329, 270, 75, 23);
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            // Pressing Escape acts as Cancel.
            CancelButton = btnCancel;
            Controls.Add(pnlErrors);
            Controls.Add(btnRetry);
            Controls.Add(btnCancel);
        }

        public IntegrityErrorList AssignedErrors
        {
            get { return oAssignedErrors; }
            set
            {
                oAssignedErrors = value;
                // Clearing first makes each assignment replace the shown items instead of adding
                // to them; a null list gets past the clear and then throws in the loop.
                pnlErrors.Controls.Clear();
                foreach (IntegrityError oError in oAssignedErrors)
                {
                    IntegrityErrorItem oItem = new IntegrityErrorItem(AHC);
                    oItem.AssignedError = oError;
                    pnlErrors.Controls.Add(oItem);
                }
            }
        }
    }
}
