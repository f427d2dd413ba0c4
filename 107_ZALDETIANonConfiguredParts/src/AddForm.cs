// AddForm, used by NonConfiguredParts.NewLineItemMaster and UpdateLineItem: the dialog in which the user picks a
// non-configured part by its item number from the catalogue, and gives its length where the part takes one. OK
// hands the part on as NCItem.
using System;
using System.Collections;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.NonConfiguredParts.Data;

namespace ZALDETIA.NonConfiguredParts.UI
{
    public class AddForm : Form
    {
        private readonly IDataAccess m_oDA;
        private readonly bool m_bReadOnly;
        private readonly TextBox txtItemNumber = new TextBox();
        private readonly TextBox txtLength = new TextBox();
        private readonly Label lblDescription = new Label();
        private readonly Button btnOK = new Button();
        private readonly Button btnCancel = new Button();
        /// <summary>
        /// Backing field for NCItem. It stays null until the caller sets NCItem or OK succeeds, so
        /// a cancelled dialog can still hand back whatever the caller put in.
        /// </summary>
        private NonConfigItem m_oItem;

        public AddForm(IDataAccess dataAccess, ArrayList overridePricePart, User.clsUser user, bool readOnly, bool allowOverrideForAllParts,
            bool showReasonCodes, bool allowSellThroughItems, bool manufacturerPricingLocked)
        {
            m_oDA = dataAccess;
            m_bReadOnly = readOnly;
            Text = "Non-Configured Part";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ClientSize = new System.Drawing.Size(320, 130);
            txtItemNumber.SetBounds(10, 10, 200, 20);
            txtLength.SetBounds(10, 40, 80, 20);
            lblDescription.SetBounds(10, 70, 300, 20);
            btnOK.SetBounds(150, 100, 75, 23);
            btnCancel.SetBounds(235, 100, 75, 23);
            btnOK.Text = "OK";
            btnCancel.Text = "Cancel";
            // OK gets no DialogResult of its own. The dialog stays open until btnOK_Click sets
            // one, which lets a failed check return with the dialog still open.
            btnCancel.DialogResult = DialogResult.Cancel;
            txtItemNumber.ReadOnly = readOnly;
            btnOK.Click += btnOK_Click;
            Controls.AddRange(new Control[] { txtItemNumber, txtLength, lblDescription, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        public ReasonCodeList ReasonCodes { get; set; }

        /// <summary>The part chosen; set before the dialog opens to edit a line's part.</summary>
        public NonConfigItem NCItem
        {
            get { return m_oItem; }
            // Setting null clears all three controls. The length box is filled only for parts with
            // CanHaveLength, and any text typed there for other parts is ignored by btnOK_Click.
            set
            {
                m_oItem = value;
                txtItemNumber.Text = value != null ? value.ItemNumber : string.Empty;
                txtLength.Text = value != null && value.CanHaveLength ? value.Length.ToString() : string.Empty;
                lblDescription.Text = value != null ? value.Description : string.Empty;
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // In read-only mode OK closes the dialog as Cancel without a lookup, so the caller
            // sees no change to NCItem.
            if (m_bReadOnly)
            {
                DialogResult = DialogResult.Cancel;
                return;
            }
            // The lookup uses the trimmed item number. An unknown item shows a message and returns
            // without a DialogResult, so the user can correct it.
            NonConfigItem item = m_oDA.GetItem(txtItemNumber.Text.Trim());
            if (item == null)
            {
                MessageBox.Show(this, "The item " + txtItemNumber.Text + " is not in the catalogue.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            if (item.CanHaveLength)
            {
                float length;
                // A MaxLength of 0 means no upper bound. With MinLength 12 and MaxLength 96, "48"
                // passes and "100" fails. With MaxLength 0, "500" passes and "5" fails. Text that
                // is not a number also fails.
                if (!float.TryParse(txtLength.Text, out length) || length < item.MinLength || (item.MaxLength > 0 && length > item.MaxLength))
                {
                    MessageBox.Show(this, "The length must be between " + item.MinLength + " and " + item.MaxLength + ".", Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                // The checked length is written onto the catalogue item returned by GetItem,
                // before that item becomes NCItem.
                item.Length = length;
            }
            // This goes through the NCItem setter, so the text boxes and label are refilled from
            // the catalogue item before the dialog closes with OK.
            NCItem = item;
            DialogResult = DialogResult.OK;
        }
    }
}
