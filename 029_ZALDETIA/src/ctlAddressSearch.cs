// ctlAddressSearch: the quote search's sold-to address criteria (QuoteSearch shows it when the configuration's
// EnableSoldToSearch names address kinds): the kind of address and its parts, handed to the search as the
// QSSA/QSBA/QSJIA fields that BaseAdvancedSearch searches on the server.
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRia;
using ZALDETIA.ApplicationObject;
using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    public class ctlAddressSearch : UserControl
    {
        // The configuration's names of the sold-to address kinds and the search fields' prefixes.
        private static readonly Dictionary<string, string> Prefixes = new Dictionary<string, string>
        {
            { "Shipping", "QSSA" }, { "Billing", "QSBA" }, { "Job Info", "QSJIA" }
        };
        private static readonly string[] Parts = { "Name", "Address1", "Address2", "City", "State", "PostalCode", "Phone", "Mobile", "Email" };

        private readonly ComboBox m_cboKind = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Top };
        private readonly Dictionary<string, TextBox> m_oBoxes = new Dictionary<string, TextBox>();
        private IAdvancedSearch m_oAdvancedSearch;
        private bool m_bCanSearchOnServer;

        public ctlAddressSearch()
        {
            TableLayoutPanel table = new TableLayoutPanel { ColumnCount = 2, Dock = DockStyle.Fill, AutoScroll = true };
            foreach (string part in Parts)
            {
                TextBox box = new TextBox { Dock = DockStyle.Fill, Name = "txt" + part };
                m_oBoxes.Add(part, box);
                table.Controls.Add(new Label { Text = part, AutoSize = true });
                table.Controls.Add(box);
            }
            Controls.Add(table);
            Controls.Add(m_cboKind);
        }

        public void Initialize(clsApplicationObject appObject, IAdvancedSearch advancedSearch, bool canSearchOnServer)
        {
            m_oAdvancedSearch = advancedSearch;
            m_bCanSearchOnServer = canSearchOnServer;
            m_cboKind.Items.Clear();
            foreach (string kind in appObject.AppConfig.EnableSoldToSearch)
                if (Prefixes.ContainsKey(kind))
                    m_cboKind.Items.Add(kind);
            if (m_cboKind.Items.Count > 0)
                m_cboKind.SelectedIndex = 0;
            Enabled = canSearchOnServer;
        }

        public void ClearFields()
        {
            foreach (TextBox box in m_oBoxes.Values)
                box.Text = string.Empty;
        }

        private bool HasCriteria()
        {
            foreach (TextBox box in m_oBoxes.Values)
                if (box.Text.Trim().Length > 0)
                    return true;
            return false;
        }

        /// <summary>
        /// The sold-to address is searched on the server only: false, with a message, when criteria are given for a
        /// search that does not run there.
        /// </summary>
        public bool ValidateBeforeSearch(bool serverSearch)
        {
            if (!HasCriteria() || (serverSearch && m_bCanSearchOnServer))
                return true;
            MessageBox.Show(Strings.SoldToIsUnavailableForLocalSearch);
            return false;
        }

        /// <summary>
        /// Puts the address parts into the search fields of the chosen kind, and clears those of the other kinds.
        /// </summary>
        public void PopulateAddressSearchFields()
        {
            string chosen = m_cboKind.SelectedItem as string;
            foreach (KeyValuePair<string, string> kind in Prefixes)
                foreach (string part in Parts)
                {
                    ZALDETIA.CommonLibrary.AdvancedSearch.Field field = m_oAdvancedSearch.SearchObject.GetField(kind.Value + part);
                    if (field != null)
                        field.Value = kind.Key == chosen ? m_oBoxes[part].Text.Trim() : string.Empty;
                }
        }
    }
}
