using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// Asks what becomes of the dealer-set (vendor independent) prices of the lines a vendor quote edit changes:
    /// reset them all, reset only the changed lines, or keep the originating vendor's price as the locked customer
    /// price. OK gives the choice in SelectedOption.
    /// </summary>
    public class FormVendorIndependentPricingReset : Form
    {
        private readonly RadioButton radioResetAll;
        private readonly RadioButton radioResetModified;
        private readonly RadioButton radioRetain;

        public FormVendorIndependentPricingReset()
        {
            Text = "Vendor Pricing";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = false;
            MaximizeBox = false;
            ClientSize = new Size(420, 150);
            radioResetAll = new RadioButton { Location = new Point(12, 12), AutoSize = true, Checked = true };
            radioResetModified = new RadioButton { Location = new Point(12, 40), AutoSize = true };
            radioRetain = new RadioButton { Location = new Point(12, 68), AutoSize = true };
            Button buttonOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(252, 112) };
            Button buttonCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(336, 112) };
            Controls.AddRange(new Control[] { radioResetAll, radioResetModified, radioRetain, buttonOK, buttonCancel });
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;
            Initialize("Customer Price");
        }

        /// <summary>Words the choices with the name the configuration gives the customer price.</summary>
        public void Initialize(string customerPriceName)
        {
            radioResetAll.Text = "Reset every " + customerPriceName + " to the vendor's pricing";
            radioResetModified.Text = "Reset the " + customerPriceName + " of the changed lines only";
            radioRetain.Text = "Keep the originating vendor's price as the " + customerPriceName + " of the changed lines";
        }

        public IndependentPricingOptions SelectedOption
        {
            get
            {
                if (radioResetModified.Checked)
                    return IndependentPricingOptions.ResetModifiedPricingOnly;
                if (radioRetain.Checked)
                    return IndependentPricingOptions.ResetModifiedPricingRetainOriginatingVendorPricing;
                return IndependentPricingOptions.ResetPricing;
            }
        }
    }
}
