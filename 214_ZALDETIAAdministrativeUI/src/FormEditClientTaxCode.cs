// FormEditClientTaxCode, opened by FormClientTaxCodeList's add and edit: the dialog that edits one client tax code's
// name, place and rates. It works on a copy; on OK, TaxCode holds the edited code, which the list saves.
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.AdministrativeUI
{
    public class FormEditClientTaxCode : Form
    {
        /// <summary>
        /// Always a separate ClientTaxCode, so the caller's object is never changed. The caller
        /// reads the result through TaxCode.
        /// </summary>
        private readonly ClientTaxCode m_oTaxCode;
        private readonly TextBox txtName = new TextBox(), txtState = new TextBox(), txtCounty = new TextBox(), txtCity = new TextBox();
        private readonly TextBox txtStateRate = new TextBox(), txtCountyRate = new TextBox(), txtCityRate = new TextBox(), txtOtherRate = new TextBox();
        private readonly TextBox txtSurTaxRate = new TextBox(), txtSurTaxLimit = new TextBox(), txtTaxExemptType = new TextBox();

        /// <summary>A null tax code starts a new one.</summary>
        public FormEditClientTaxCode(Icon icon, ClientTaxCode taxCode, clsApplicationObject appObject)
        {
            m_oTaxCode = new ClientTaxCode();
            if (taxCode != null)
            {
                // The copy is made by round-tripping the serialization. A null taxCode leaves the
                // new object's defaults.
                m_oTaxCode.LoadSerialization(taxCode.GetSerialization());
            }
            Icon = icon;
            Text = AdministrativeUIresources.Strings.Name;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;

            var table = new TableLayoutPanel { ColumnCount = 2, AutoSize = true, Dock = DockStyle.Fill, Padding = new Padding(8) };
            AddRow(table, AdministrativeUIresources.Strings.Name, txtName, m_oTaxCode.Name);
            AddRow(table, "State", txtState, m_oTaxCode.State);
            AddRow(table, "County", txtCounty, m_oTaxCode.County);
            AddRow(table, "City", txtCity, m_oTaxCode.City);
            // Rates are written in the current culture, which is also what double.TryParse and
            // decimal.TryParse use in butOK_Click. In a comma-decimal culture, 0.065 shows as
            // 0,065 and parses back the same.
            AddRow(table, "State rate", txtStateRate, m_oTaxCode.StateRate.ToString(CultureInfo.CurrentCulture));
            AddRow(table, "County rate", txtCountyRate, m_oTaxCode.CountyRate.ToString(CultureInfo.CurrentCulture));
            AddRow(table, "City rate", txtCityRate, m_oTaxCode.CityRate.ToString(CultureInfo.CurrentCulture));
            AddRow(table, "Other rate", txtOtherRate, m_oTaxCode.OtherRate.ToString(CultureInfo.CurrentCulture));
            AddRow(table, "Surtax rate", txtSurTaxRate, m_oTaxCode.SurTaxRate.ToString(CultureInfo.CurrentCulture));
            AddRow(table, "Surtax limit", txtSurTaxLimit, m_oTaxCode.SurTaxLimit.ToString(CultureInfo.CurrentCulture));
            AddRow(table, "Tax exempt type", txtTaxExemptType, m_oTaxCode.TaxExemptType);

            var butOK = new Button { Text = "OK" };
            var butCancel = new Button { Text = AdministrativeUIresources.Strings.Cancel, DialogResult = DialogResult.Cancel };
            butOK.Click += butOK_Click;
            var buttons = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.RightToLeft, Dock = DockStyle.Fill };
            buttons.Controls.Add(butCancel);
            buttons.Controls.Add(butOK);
            // After the eleven label-and-box rows, the button panel takes a row of its own that
            // spans both columns.
            table.Controls.Add(buttons);
            table.SetColumnSpan(buttons, 2);
            Controls.Add(table);
            AcceptButton = butOK;
            CancelButton = butCancel;
        }

        /// <summary>The edited tax code; read it after OK.</summary>
        public ClientTaxCode TaxCode
        {
            get { return m_oTaxCode; }
        }

        /// <summary>
        /// With two columns the table fills cells left to right, so each call puts the label and
        /// box side by side on one row. A null value shows as empty.
        /// </summary>
        private static void AddRow(TableLayoutPanel table, string label, TextBox box, string value)
        {
            box.Width = 200;
            box.Text = value ?? string.Empty;
            table.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left });
            table.Controls.Add(box);
        }

        /// <summary>A name is required and every rate must be a number; otherwise the dialog stays open.</summary>
        private void butOK_Click(object sender, EventArgs e)
        {
            double stateRate, countyRate, cityRate, otherRate;
            decimal surTaxRate, surTaxLimit;
            if (txtName.Text.Trim().Length == 0)
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.ANameIsRequired, Text);
                return;
            }
            // The parses short-circuit at the first failure, and an empty box fails too. For
            // example, "abc" as the county rate shows the message and writes nothing.
            if (!double.TryParse(txtStateRate.Text, out stateRate) || !double.TryParse(txtCountyRate.Text, out countyRate) ||
                !double.TryParse(txtCityRate.Text, out cityRate) || !double.TryParse(txtOtherRate.Text, out otherRate) ||
                !decimal.TryParse(txtSurTaxRate.Text, out surTaxRate) || !decimal.TryParse(txtSurTaxLimit.Text, out surTaxLimit))
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.TaxValidation, Text);
                return;
            }
            // Fields are written only after every parse has succeeded, so a rejected OK leaves
            // m_oTaxCode unchanged.
            m_oTaxCode.Name = txtName.Text.Trim();
            m_oTaxCode.State = txtState.Text.Trim();
            m_oTaxCode.County = txtCounty.Text.Trim();
            m_oTaxCode.City = txtCity.Text.Trim();
            m_oTaxCode.StateRate = stateRate;
            m_oTaxCode.CountyRate = countyRate;
            m_oTaxCode.CityRate = cityRate;
            m_oTaxCode.OtherRate = otherRate;
            m_oTaxCode.SurTaxRate = surTaxRate;
            m_oTaxCode.SurTaxLimit = surTaxLimit;
            m_oTaxCode.TaxExemptType = txtTaxExemptType.Text.Trim();
            // butOK has no DialogResult of its own, so the dialog closes only once both checks
            // pass.
            DialogResult = DialogResult.OK;
        }
    }
}
