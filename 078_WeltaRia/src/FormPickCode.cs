// FormPickCode: the list both billing-tab pickers (FormTaxCode, FormCustomerPaymentTerms, written from their callers)
// share: codes with their descriptions, one to pick; OK with a row picked (or a double click) hands its tag to Picked
// and returns OK.
using System;
using System.Windows.Forms;

namespace WeltaRia
{
    /// <summary>
    /// Base dialog for picking one code from a two-column list. A subclass's constructor fills the
    /// rows through AddCode, each row carrying a tag, and overrides Picked to keep what the chosen
    /// tag stands for. OK starts disabled and is enabled only while a row is selected. OK, Enter or
    /// a double click passes the selected row's tag to Picked and then sets DialogResult to OK,
    /// which closes the modal dialog. Cancel and Escape close it with Cancel and never call Picked.
    /// </summary>
    public abstract class FormPickCode : Form
    {
        private readonly ListView lvCodes;
        private readonly Button btnOK;
        private readonly Button btnCancel;

        protected FormPickCode(string listName, string formName, string title)
        {
            lvCodes = new ListView();
            lvCodes.Name = listName;
            lvCodes.View = View.Details;
            lvCodes.FullRowSelect = true;
            lvCodes.HideSelection = false;
            lvCodes.MultiSelect = false;
            lvCodes.SetBounds(12, 12, 420, 250);
            lvCodes.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lvCodes.Columns.Add("Code", 120);
            lvCodes.Columns.Add("Description", 280);
            // The handler reads btnOK only when the event fires, which is after the constructor
            // has created the button, so wiring it before btnOK is assigned does no harm.
            lvCodes.SelectedIndexChanged += delegate { btnOK.Enabled = lvCodes.SelectedItems.Count > 0; };
            // A double click goes through the OK handler, which returns without doing anything
            // when no row is selected.
            lvCodes.DoubleClick += new EventHandler(btnOK_Click);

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
            // A DialogResult on the button closes the modal form with Cancel without needing a
            // handler.
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.SetBounds(357, 272, 75, 23);
            btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;

            ClientSize = new System.Drawing.Size(444, 307);
            Controls.Add(lvCodes);
            Controls.Add(btnOK);
            Controls.Add(btnCancel);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            StartPosition = FormStartPosition.CenterParent;
            ShowInTaskbar = false;
            Name = formName;
            Text = title;
        }

        protected void AddCode(string code, string description, object tag)
        {
            ListViewItem item = new ListViewItem(code);
            item.SubItems.Add(description);
            item.Tag = tag;
            lvCodes.Items.Add(item);
        }

        /// <summary>Keeps what the row picked stands for.</summary>
        protected abstract void Picked(object tag);

        private void btnOK_Click(object sender, EventArgs e)
        {
            // This guard covers the double-click path, which can fire while nothing is selected.
            if (lvCodes.SelectedItems.Count == 0)
                return;
            // Picked runs before DialogResult is set, so the subclass's result property is already
            // filled when ShowDialog returns OK.
            Picked(lvCodes.SelectedItems[0].Tag);
            DialogResult = DialogResult.OK;
        }
    }
}
