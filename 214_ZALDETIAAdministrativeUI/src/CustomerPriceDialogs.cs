// FormCustomerPriceManagement, FormCustomerPriceItemEdit: 009's Form1 opens customer price management;
// CtrlCustomerPriceManagement adds and edits its items in FormCustomerPriceItemEdit, which picks codes and clients in
// FormCustomerPriceItemDiscountCodes and FormCustomerPriceItemClients beside it.
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.AdministrativeUI
{
    /// <summary>Window whose only content is a CtrlCustomerPriceManagement docked to fill it.</summary>
    public class FormCustomerPriceManagement : Form
    {
        /// <summary>
        /// The control is created with the form and docked to fill it; Init then hands it the
        /// remote data access and the application configuration taken from appObject.
        /// </summary>
        private readonly CtrlCustomerPriceManagement ctrlCustomerPriceManagement = new CtrlCustomerPriceManagement();

        public FormCustomerPriceManagement(clsApplicationObject appObject, Icon icon)
        {
            Icon = icon;
            Text = "Customer Price Management";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(800, 500);
            ctrlCustomerPriceManagement.Dock = DockStyle.Fill;
            Controls.Add(ctrlCustomerPriceManagement);
            ctrlCustomerPriceManagement.Init(appObject.RemoteDataAccessSQL, appObject.AppConfig);
        }
    }

    /// <summary>
    /// Edits one customer price item in place (description, brand, price base and discount form, dates, flags, discount
    /// codes, clients); the caller stores it after OK.
    /// </summary>
    public class FormCustomerPriceItemEdit : Form
    {
        /// <summary>
        /// The five price bases offered in cboBase. An item's Type holds one of these OR'ed with
        /// one entry of DiscountForms, and SelectedType rebuilds it the same way.
        /// </summary>
        private static readonly CustomerPriceItem.Types[] PriceBases = {
            CustomerPriceItem.Types.MarkupDealerPriceToCreateCustomerListPrice, CustomerPriceItem.Types.DiscountListPriceToCreateCustomerListPrice,
            CustomerPriceItem.Types.DiscountListPriceToCreateCustomerPrice, CustomerPriceItem.Types.DiscountCustomerListPriceToCreateCustomerPrice,
            CustomerPriceItem.Types.MarkupDealerPriceToCreateCustomerPrice };
        /// <summary>
        /// The four discount forms offered in cboForm. They combine with a price base in Type.
        /// </summary>
        private static readonly CustomerPriceItem.Types[] DiscountForms = {
            CustomerPriceItem.Types.Percentage, CustomerPriceItem.Types.Amount, CustomerPriceItem.Types.CustomerListPricePreCalculated,
            CustomerPriceItem.Types.Tiered };

        /// <summary>
        /// The caller's own object. Nothing is written to it before ok_Click passes validation, so
        /// Cancel leaves the item as it was.
        /// </summary>
        private readonly CustomerPriceItem m_oItem;
        private readonly ARemoteDataAccessSQL m_oRemoteDataAccessSQL;
        private readonly ApplicationConfiguration.clsApplicationConfiguration m_oConfig;
        /// <summary>
        /// Working copies of the item's codes and clients. Add and Remove change only these lists,
        /// and ok_Click copies them back to the item.
        /// </summary>
        private readonly DiscountCodeList m_oCodes = new DiscountCodeList();
        private readonly ClientsList m_oClients = new ClientsList();

        private readonly TextBox txtDescription = new TextBox();
        private readonly ComboBox cboBrand = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, DisplayMember = "DisplayName" };
        private readonly ComboBox cboBase = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly ComboBox cboForm = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly DateTimePicker dtpStart = new DateTimePicker { Format = DateTimePickerFormat.Short };
        /// <summary>
        /// When the check box is unchecked the item has no end date, and ok_Click stores the
        /// largest SmallDateTime instead.
        /// </summary>
        private readonly DateTimePicker dtpEnd = new DateTimePicker { Format = DateTimePickerFormat.Short, ShowCheckBox = true };
        private readonly CheckBox chkPromotional = new CheckBox { Text = "Promotional" }, chkExclusive = new CheckBox { Text = "Exclusive" },
            chkAutoApply = new CheckBox { Text = "Auto apply" }, chkManuallyApplied = new CheckBox { Text = "Manually applied" };
        /// <summary>
        /// listCodes has no DisplayMember, so each DiscountCode is shown by its ToString.
        /// </summary>
        private readonly ListBox listCodes = new ListBox(), listClients = new ListBox { DisplayMember = "ClientName" };

        public FormCustomerPriceItemEdit(ref CustomerPriceItem item, ARemoteDataAccessSQL remoteDataAccessSQL, CPBrandList brands,
            ApplicationConfiguration.clsApplicationConfiguration config)
        {
            m_oItem = item;
            m_oRemoteDataAccessSQL = remoteDataAccessSQL;
            m_oConfig = config;
            Text = "Customer Price Item";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            ClientSize = new Size(560, 420);

            // Rows start at y = 10 and are 28 pixels apart, so after the six rows y is 10 + 6 × 28
            // = 178. That is where the check boxes go.
            int y = 10;
            foreach (var row in new[] { Tuple.Create("Description", (Control)txtDescription), Tuple.Create("Brand", (Control)cboBrand),
                Tuple.Create("Price base", (Control)cboBase), Tuple.Create("Discount form", (Control)cboForm),
                Tuple.Create("Start date", (Control)dtpStart), Tuple.Create("End date", (Control)dtpEnd) })
            {
                Controls.Add(new Label { Text = row.Item1, Location = new Point(10, y + 3), AutoSize = true });
                row.Item2.SetBounds(110, y, 300, 21);
                Controls.Add(row.Item2);
                y += 28;
            }
            int x = 10;
            // The four check boxes share one row at x = 10, 145, 280 and 415. Each is 130 wide, so
            // the last one ends at 545, inside the 560-pixel client width.
            foreach (CheckBox check in new[] { chkPromotional, chkExclusive, chkAutoApply, chkManuallyApplied })
            {
                check.SetBounds(x, y, 130, 21);
                Controls.Add(check);
                x += 135;
            }
            // Here y is 208. The lists sit at 226 and are 120 tall, and y += 143 puts the add and
            // remove buttons at 351, above OK and Cancel at 385.
            y += 30;
            Controls.Add(new Label { Text = "Discount codes", Location = new Point(10, y), AutoSize = true });
            Controls.Add(new Label { Text = "Clients", Location = new Point(285, y), AutoSize = true });
            listCodes.SetBounds(10, y + 18, 265, 120);
            listClients.SetBounds(285, y + 18, 265, 120);
            Controls.Add(listCodes);
            Controls.Add(listClients);
            y += 143;
            AddButton("Add codes", 10, y, AddCodes);
            // Remove relies on the list box rows and the backing list being in the same order,
            // which RefreshLists keeps.
            AddButton("Remove code", 100, y, () => Remove(listCodes, m_oCodes));
            AddButton("Add clients", 285, y, AddClients);
            AddButton("Remove client", 375, y, () => Remove(listClients, m_oClients));

            Button ok = new Button { Text = "OK" };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.SetBounds(380, 385, 80, 25);
            cancel.SetBounds(470, 385, 80, 25);
            ok.Click += ok_Click;
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;

            // With null brands the combo stays empty. In that case ok_Click rejects every attempt,
            // because it needs a brand.
            if (brands != null)
                foreach (CPBrand brand in brands)
                {
                    cboBrand.Items.Add(brand);
                    // The brand whose BrandID matches the item's is preselected. If none matches,
                    // nothing is selected.
                    if (brand.BrandID == item.BrandID)
                        cboBrand.SelectedItem = brand;
                }
            foreach (CustomerPriceItem.Types type in PriceBases)
            {
                cboBase.Items.Add(type);
                // An entry is selected only when all of its bits are set in item.Type. If several
                // entries match, the last one wins.
                if ((item.Type & type) == type)
                    cboBase.SelectedItem = type;
            }
            foreach (CustomerPriceItem.Types type in DiscountForms)
            {
                cboForm.Items.Add(type);
                if ((item.Type & type) == type)
                    cboForm.SelectedItem = type;
            }
            // SelectedType unboxes both SelectedItem values, so each combo must hold a selection.
            // When no flag matched, the first entry is used.
            if (cboBase.SelectedItem == null) cboBase.SelectedIndex = 0;
            if (cboForm.SelectedItem == null) cboForm.SelectedIndex = 0;
            txtDescription.Text = item.Description;
            // An unset start date (MinValue) is shown as today.
            dtpStart.Value = item.StartDate == DateTime.MinValue ? DateTime.Today : item.StartDate;
            // An item with no end date holds the largest date the database stores.
            dtpEnd.Checked = item.EndDate != DateTime.MinValue && item.EndDate != DateTimeExtensions.MaxValueForSmallDateTime(item.EndDate);
            // With no end date, the picker keeps its default value and stays unchecked.
            if (dtpEnd.Checked)
                dtpEnd.Value = item.EndDate;
            chkPromotional.Checked = item.Promotional;
            chkExclusive.Checked = item.Exclusive;
            chkAutoApply.Checked = item.AutoApply;
            chkManuallyApplied.Checked = item.ManuallyApplied;
            if (item.DiscountCodes != null)
                foreach (DiscountCode code in item.DiscountCodes)
                    m_oCodes.Add(code);
            if (item.Clients != null)
                foreach (Clients client in item.Clients)
                    m_oClients.Add(client);
            RefreshLists();
        }

        /// <summary>
        /// Wraps a parameterless action as the Click handler of an 85 × 25 button.
        /// </summary>
        private void AddButton(string text, int x, int y, Action click)
        {
            Button button = new Button { Text = text };
            button.SetBounds(x, y, 85, 25);
            button.Click += (s, e) => click();
            Controls.Add(button);
        }

        /// <summary>
        /// Combines the two selections, for example DiscountListPriceToCreateCustomerPrice |
        /// Percentage.
        /// </summary>
        private CustomerPriceItem.Types SelectedType
        {
            get { return (CustomerPriceItem.Types)cboBase.SelectedItem | (CustomerPriceItem.Types)cboForm.SelectedItem; }
        }

        private void AddCodes()
        {
            CustomerPriceItem.Types type = SelectedType;
            // markup is true when either markup price base is chosen. It is passed to the code
            // picker along with whether the form is Percentage.
            bool markup = (type & (CustomerPriceItem.Types.MarkupDealerPriceToCreateCustomerListPrice | CustomerPriceItem.Types.MarkupDealerPriceToCreateCustomerPrice)) != 0;
            using (FormCustomerPriceItemDiscountCodes form = new FormCustomerPriceItemDiscountCodes())
            {
                // The full code list is fetched from the server each time the picker opens, and
                // the current working codes are passed in with it.
                form.InitializeForAdd(m_oRemoteDataAccessSQL.GetAllDiscountCodes(), m_oCodes, type, markup, (type & CustomerPriceItem.Types.Percentage) != 0);
                // Codes are appended as returned, and only after OK with a non-null ChosenCodes.
                if (form.ShowDialog(this) == DialogResult.OK && form.ChosenCodes != null)
                    foreach (DiscountCode code in form.ChosenCodes)
                        m_oCodes.Add(code);
            }
            RefreshLists();
        }

        private void AddClients()
        {
            // The clients dialog fills chosen, and its contents are appended to the working list
            // only after OK.
            ClientsList chosen = new ClientsList();
            using (FormCustomerPriceItemClients form = new FormCustomerPriceItemClients(m_oClients, chosen, m_oRemoteDataAccessSQL, m_oConfig))
            {
                if (form.ShowDialog(this) == DialogResult.OK)
                    foreach (Clients client in chosen)
                        m_oClients.Add(client);
            }
            RefreshLists();
        }

        /// <summary>
        /// The list box index also indexes items. When nothing is selected, the method only
        /// refreshes.
        /// </summary>
        private void Remove(ListBox list, System.Collections.IList items)
        {
            if (list.SelectedIndex >= 0)
                items.RemoveAt(list.SelectedIndex);
            RefreshLists();
        }

        /// <summary>
        /// Rebuilds both list boxes from the working lists, which also clears any selection.
        /// </summary>
        private void RefreshLists()
        {
            listCodes.Items.Clear();
            foreach (DiscountCode code in m_oCodes)
                listCodes.Items.Add(code);
            listClients.Items.Clear();
            foreach (Clients client in m_oClients)
                listClients.Items.Add(client);
        }

        private void ok_Click(object sender, EventArgs e)
        {
            // Checks run in order: description and brand first, then dates.
            if (txtDescription.Text.Trim().Length == 0 || cboBrand.SelectedItem == null)
            {
                MessageBox.Show(this, "Enter a description and choose a brand.", Text);
                return;
            }
            // Only the date parts are compared, so an end date on the start day is accepted. A
            // start on the 5th with an end on the 4th is rejected.
            if (dtpEnd.Checked && dtpEnd.Value.Date < dtpStart.Value.Date)
            {
                MessageBox.Show(this, "The end date comes before the start date.", Text);
                return;
            }
            m_oItem.Description = txtDescription.Text.Trim();
            m_oItem.BrandID = ((CPBrand)cboBrand.SelectedItem).BrandID;
            m_oItem.Type = SelectedType;
            m_oItem.StartDate = dtpStart.Value.Date;
            // This mirrors the constructor's test: an unchecked end date is stored as
            // MaxValueForSmallDateTime.
            m_oItem.EndDate = dtpEnd.Checked ? dtpEnd.Value.Date : DateTimeExtensions.MaxValueForSmallDateTime(dtpEnd.Value);
            m_oItem.Promotional = chkPromotional.Checked;
            m_oItem.Exclusive = chkExclusive.Checked;
            m_oItem.AutoApply = chkAutoApply.Checked;
            m_oItem.ManuallyApplied = chkManuallyApplied.Checked;
            // The item's own collections are cleared and refilled rather than replaced, so the
            // caller keeps the same collection objects.
            m_oItem.DiscountCodes.Clear();
            foreach (DiscountCode code in m_oCodes)
                m_oItem.DiscountCodes.Add(code);
            m_oItem.Clients.Clear();
            foreach (Clients client in m_oClients)
                m_oItem.Clients.Add(client);
            // The OK button has no DialogResult of its own. The dialog therefore closes only here,
            // after validation passes.
            DialogResult = DialogResult.OK;
        }
    }
}
