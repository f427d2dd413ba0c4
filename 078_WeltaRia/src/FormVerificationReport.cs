// FormVerificationReport: the quote verification report (the line items toolbar's Verify button hands
// DisplayVerificationReport to 152's QuoteVerificationHelper.CompleteVerification; 186's older helper shows the same
// window): the lines whose verification could be completed and those that could not. Done (OK) lets the helper commit the
// completed lines; Cancel or closing does not. With no brand filtering every line can be completed, so no report is shown
// and the result counts as accepted.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public class FormVerificationReport : Form
    {
        private readonly ListView lvCompleted;
        private readonly ListView lvNotCompleted;

        public FormVerificationReport(Icon icon, clsApplicationObject appObject, clsQuotation quote, List<clsLineItemMaster> linesCompleted,
            List<clsLineItemMaster> linesNotCompleted, bool readOnly)
        {
            Icon = icon;
            Text = "Quote Verification - " + quote.QuotationName;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(520, 420);

            lvCompleted = CreateList("lvCompleted", "Lines verified", new System.Drawing.Point(12, 12), linesCompleted);
            lvNotCompleted = CreateList("lvNotCompleted", "Lines not verified", new System.Drawing.Point(12, 192), linesNotCompleted);

            Button btnDone = new Button { Name = "btnDone", Text = readOnly ? "Close" : "Done", DialogResult = DialogResult.OK, Location = new System.Drawing.Point(352, 385), Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            Button btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new System.Drawing.Point(433, 385), Anchor = AnchorStyles.Bottom | AnchorStyles.Right, Visible = !readOnly };
            Controls.AddRange(new Control[] { lvCompleted, lvNotCompleted, btnDone, btnCancel });
            AcceptButton = btnDone;
            CancelButton = readOnly ? btnDone : btnCancel;
        }

        private ListView CreateList(string name, string title, System.Drawing.Point location, List<clsLineItemMaster> lines)
        {
            ListView list = new ListView { Name = name, View = View.Details, FullRowSelect = true, Location = location, Size = new Size(496, 170), Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right };
            list.Columns.Add(title, 80);
            list.Columns.Add("Description", 400);
            if (lines != null)
            {
                foreach (clsLineItemMaster lim in lines)
                {
                    list.Items.Add(new ListViewItem(new[] { lim.NumberForDisplay.ToString(), lim.Description }));
                }
            }
            return list;
        }

        /// <summary>Shows the report; true when the user accepts it (Done), or when there is no brand filtering to report on.</summary>
        public static bool DisplayVerificationReport(clsApplicationObject appObject, clsQuotation quote, List<clsLineItemMaster> linesCompleted,
            List<clsLineItemMaster> linesNotCompleted, bool readOnly)
        {
            if (appObject.AppConfig.BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.None)
            {
                return true;
            }
            using (FormVerificationReport form = new FormVerificationReport(appObject.AppConfig.ApplicationIconActual, appObject, quote, linesCompleted, linesNotCompleted, readOnly))
            {
                return form.ShowDialog() == DialogResult.OK;
            }
        }
    }
}
