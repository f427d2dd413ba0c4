// FormCustomerPaymentTerms: missing from the first commit; written from its caller (the billing tab's payment terms button,
// MasterControlQuoteBillingInfo): the payment terms the client may be given (code and description), one to pick. OK with a
// term picked returns OK and its ID in CustomerPaymentTermsID; a double click picks too.
using System;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class FormCustomerPaymentTerms : Form
    {
        private readonly ListView lvTerms;
        private readonly Button btnOK;
        private readonly Button btnCancel;

        public FormCustomerPaymentTerms(clsApplicationObject appObject, Guid clientID)
        {
            lvTerms = new ListView();
            lvTerms.Name = "lvTerms";
            lvTerms.View = View.Details;
            lvTerms.FullRowSelect = true;
            lvTerms.HideSelection = false;
            lvTerms.MultiSelect = false;
            lvTerms.SetBounds(12, 12, 420, 250);
            lvTerms.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lvTerms.Columns.Add("Code", 120);
            lvTerms.Columns.Add("Description", 280);
            lvTerms.SelectedIndexChanged += delegate { btnOK.Enabled = lvTerms.SelectedItems.Count > 0; };
            lvTerms.DoubleClick += new EventHandler(btnOK_Click);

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
            Controls.Add(lvTerms);
            Controls.Add(btnOK);
            Controls.Add(btnCancel);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            StartPosition = FormStartPosition.CenterParent;
            ShowInTaskbar = false;
            Name = "FormCustomerPaymentTerms";
            Text = "Payment Terms";

            DealerCustomerPaymentTermList terms = appObject.DataAccess.GetDealerCustomerPaymentTerms(clientID);
            if (terms != null)
            {
                foreach (DealerCustomerPaymentTerm term in terms)
                {
                    ListViewItem item = new ListViewItem(term.PaymentTermCode);
                    item.SubItems.Add(term.PaymentTermDesc);
                    item.Tag = term;
                    lvTerms.Items.Add(item);
                }
            }
        }

        /// <summary>The ID of the payment terms picked.</summary>
        public int CustomerPaymentTermsID { get; private set; }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (lvTerms.SelectedItems.Count == 0)
                return;
            CustomerPaymentTermsID = ((DealerCustomerPaymentTerm)lvTerms.SelectedItems[0].Tag).PaymentTermsID;
            DialogResult = DialogResult.OK;
        }
    }
}
