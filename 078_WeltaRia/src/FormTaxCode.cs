// FormTaxCode: missing from the first commit; written from its caller (the billing tab's tax code button,
// MasterControlQuoteBillingInfo): the client's active tax codes (code and description), one to pick. OK with a code picked
// returns OK and the code in TaxCodeObject (the billing tab takes its rate from it); a double click picks too.
using System;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class FormTaxCode : Form
    {
        private readonly ListView lvTaxCodes;
        private readonly Button btnOK;
        private readonly Button btnCancel;

        public FormTaxCode(clsApplicationObject appObject, Guid clientID)
        {
            lvTaxCodes = new ListView();
            lvTaxCodes.Name = "lvTaxCodes";
            lvTaxCodes.View = View.Details;
            lvTaxCodes.FullRowSelect = true;
            lvTaxCodes.HideSelection = false;
            lvTaxCodes.MultiSelect = false;
            lvTaxCodes.SetBounds(12, 12, 420, 250);
            lvTaxCodes.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lvTaxCodes.Columns.Add("Code", 120);
            lvTaxCodes.Columns.Add("Description", 280);
            lvTaxCodes.SelectedIndexChanged += delegate { btnOK.Enabled = lvTaxCodes.SelectedItems.Count > 0; };
            lvTaxCodes.DoubleClick += new EventHandler(btnOK_Click);

            btnOK = new Button();
            btnOK.Name = "btnOK";
            btnOK.Text = "OK";
            btnOK.Enabled = false;
            btnOK.SetBounds(276, 272, 75, 23);
            btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnOK.Click += new EventHandler(btnOK_Click);

            btnCancel = new Button();
            btnCancel.Name = "btnCancel";
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.SetBounds(357, 272, 75, 23);
            btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;

            ClientSize = new System.Drawing.Size(444, 307);
            Controls.Add(lvTaxCodes);
            Controls.Add(btnOK);
            Controls.Add(btnCancel);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            StartPosition = FormStartPosition.CenterParent;
            ShowInTaskbar = false;
            Name = "FormTaxCode";
            Text = "Tax Codes";

            TaxCodeBillingList taxCodes = appObject.DataAccess.GetTaxCodeBillingList(clientID);
            if (taxCodes != null)
            {
                foreach (TaxCodeBilling taxCode in taxCodes)
                {
                    if (!taxCode.Active)
                        continue;
                    ListViewItem item = new ListViewItem(taxCode.Code);
                    item.SubItems.Add(taxCode.Description);
                    item.Tag = taxCode;
                    lvTaxCodes.Items.Add(item);
                }
            }
        }

        /// <summary>The tax code picked.</summary>
        public TaxCodeBilling TaxCodeObject { get; private set; }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (lvTaxCodes.SelectedItems.Count == 0)
                return;
            TaxCodeObject = (TaxCodeBilling)lvTaxCodes.SelectedItems[0].Tag;
            DialogResult = DialogResult.OK;
        }
    }
}
