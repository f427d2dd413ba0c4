// DefaultShippingControl, the "Default Shipping" tab of frmPreferences (shown when the user belongs to one client and
// the main window passes that client's shipping addresses, the ClientsShipAddresses table of GetClientShipping). The
// user picks the address new quotes start with; Save keeps it in the user's preferences
// (ApplicationPrefs.DefaultShippingAddress, which the quote header reads), Guid.Empty for none.
using System;
using System.Data;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.ApplicationPrefs
{
    public class DefaultShippingControl : System.Windows.Forms.UserControl
    {
        private ApplicationPrefs m_oAppPrefs;
        private Label labelDefaultShipping;
        private ListView listViewShipping;

        public DefaultShippingControl()
        {
            labelDefaultShipping = new Label { Dock = DockStyle.Top, Height = 20, Text = "Default shipping address for new quotes:" };
            listViewShipping = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true, MultiSelect = false, HideSelection = false, CheckBoxes = true };
            listViewShipping.Columns.Add("Name", 150);
            listViewShipping.Columns.Add("Address", 180);
            listViewShipping.Columns.Add("City", 110);
            listViewShipping.Columns.Add("State", 60);
            listViewShipping.ItemChecked += new ItemCheckedEventHandler(listViewShipping_ItemChecked);
            Controls.Add(listViewShipping);
            Controls.Add(labelDefaultShipping);
        }

        public void Initialize(clsApplicationObject appObject, DataSet Shipping, bool IsManufacturer)
        {
            m_oAppPrefs = appObject.User.ApplicationPreferences;
            listViewShipping.Items.Clear();
            if (Shipping == null || Shipping.Tables.Count == 0)
                return;

            foreach (DataRow row in Shipping.Tables[0].Rows)
            {
                ListViewItem item = new ListViewItem(Text(row, "Name"));
                item.SubItems.Add(Text(row, "Address1"));
                item.SubItems.Add(Text(row, "City"));
                item.SubItems.Add(Text(row, "State"));
                item.Tag = (Guid)row["ID"];
                listViewShipping.Items.Add(item);
                // The saved choice is checked again (the handler unchecks the others).
                if (m_oAppPrefs.DefaultShippingAddress != Guid.Empty && m_oAppPrefs.DefaultShippingAddress == (Guid)item.Tag)
                    item.Checked = true;
            }
        }

        /// <summary>The checked address becomes the default; none checked clears it.</summary>
        public void Save()
        {
            Guid defaultAddress = Guid.Empty;
            foreach (ListViewItem item in listViewShipping.Items)
            {
                if (item.Checked)
                {
                    defaultAddress = (Guid)item.Tag;
                    break;
                }
            }
            m_oAppPrefs.DefaultShippingAddress = defaultAddress;
        }

        private static string Text(DataRow row, string column)
        {
            return row.Table.Columns.Contains(column) && row[column] != DBNull.Value ? row[column].ToString() : string.Empty;
        }

        // One default: checking an address unchecks the one checked before.
        private void listViewShipping_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            if (!e.Item.Checked)
                return;
            foreach (ListViewItem item in listViewShipping.Items)
            {
                if (item != e.Item && item.Checked)
                    item.Checked = false;
            }
        }
    }
}
