// PriceModTableControl, DiscountTableControl, LineItemDiscountsFormContext: declared nowhere; written from their callers
// (FormPriceModsDiscounts hosts the two tables, LineItemDiscountsShared and 078/006 open it in a context).
// A table edits a copy of a name/value list: one row per modifier the user may see, custom rows added and removed with
// the table's buttons; the form asks it whether the list changed and takes the edited copy back.
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.PriceMods
{
    /// <summary>Where the line item discounts form is opened from.</summary>
    public enum LineItemDiscountsFormContext
    {
        Quotation,
        LineDiscountsForm,
        SpecialOrder
    }

    public class PriceModTableControl : UserControl
    {
        protected readonly DataGridView grid = new DataGridView();
        private readonly FlowLayoutPanel buttons = new FlowLayoutPanel();
        private readonly Button btnAdd = new Button();
        private readonly Button btnRemove = new Button();
        private clsNameValueVisibleList m_oOriginal = new clsNameValueVisibleList();
        private clsNameValueVisibleList m_oList = new clsNameValueVisibleList();
        private bool m_bViewAll;
        private bool m_bReadOnly;
        private float m_fMaxNegativeValue;

        public PriceModTableControl()
        {
            grid.Dock = DockStyle.Fill;
            grid.AllowUserToAddRows = false;
            grid.AllowUserToDeleteRows = false;
            grid.RowHeadersVisible = false;
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            grid.Columns.Add("colName", "Name");
            grid.Columns.Add("colValue", "Value");
            grid.CellEndEdit += (s, e) => TakeCell(grid.Rows[e.RowIndex]);
            btnAdd.Text = "Add";
            btnRemove.Text = "Remove";
            btnAdd.Click += (s, e) => AddRow();
            btnRemove.Click += (s, e) => RemoveRow();
            buttons.Dock = DockStyle.Bottom;
            buttons.Height = 30;
            buttons.Controls.Add(btnAdd);
            buttons.Controls.Add(btnRemove);
            Controls.Add(grid);
            Controls.Add(buttons);
            Size = new Size(300, 150);
        }

        /// <summary>
        /// viewAllModifiers shows the hidden modifiers too; a read-only table takes no edits. A negative value of a custom
        /// or overridden modifier may go down to maxNegativeValue and no lower (0: no negative value).
        /// </summary>
        public void Initialize(bool viewAllModifiers, bool readOnly, float maxNegativeValue)
        {
            Initialize(viewAllModifiers, readOnly);
            m_fMaxNegativeValue = maxNegativeValue;
        }

        protected void Initialize(bool viewAllModifiers, bool readOnly)
        {
            m_bViewAll = viewAllModifiers;
            m_bReadOnly = readOnly;
            grid.ReadOnly = readOnly;
            buttons.Visible = !readOnly;
        }

        public void LoadList(clsNameValueVisibleList list)
        {
            m_oOriginal = list ?? new clsNameValueVisibleList();
            m_oList = (clsNameValueVisibleList)m_oOriginal.Clone();
            grid.Rows.Clear();
            foreach (clsNameValueVisible item in m_oList)
            {
                if (m_bViewAll || item.Visible)
                    AddGridRow(item);
            }
        }

        public void HideAddRemoveButtons()
        {
            buttons.Visible = false;
        }

        /// <summary>Every value shown must be a number; a custom or overridden one not below the negative limit.</summary>
        public bool ValidateBeforeSave()
        {
            foreach (DataGridViewRow row in grid.Rows)
            {
                clsNameValueVisible item = (clsNameValueVisible)row.Tag;
                double value;
                if (!double.TryParse(item.Value, NumberStyles.Float, CultureInfo.CurrentCulture, out value)
                    || ((item.Custom || item.Override) && value < 0 && value < m_fMaxNegativeValue))
                {
                    grid.CurrentCell = row.Cells[1];
                    MessageBox.Show(this, PriceModsDiscountsResources.Strings.PleaseEnterAValidNumber + m_fMaxNegativeValue.ToString() + ") for price modifier " + item.Name + ".", Text);
                    return false;
                }
            }
            return true;
        }

        /// <summary>True when rows were added or removed, or a name or value differs from the list loaded.</summary>
        public bool ListWasUpdated()
        {
            if (m_oList.Count != m_oOriginal.Count)
                return true;
            for (int i = 0; i < m_oList.Count; i++)
            {
                if (m_oList[i].Name != m_oOriginal[i].Name || m_oList[i].Value != m_oOriginal[i].Value)
                    return true;
            }
            return false;
        }

        public clsNameValueVisibleList GetUpdatedList()
        {
            return m_oList;
        }

        protected virtual void AddGridRow(clsNameValueVisible item)
        {
            int index = grid.Rows.Add(item.DisplayName, item.Value);
            grid.Rows[index].Tag = item;
            // Only a custom row's name can be changed.
            grid.Rows[index].Cells[0].ReadOnly = m_bReadOnly || !item.Custom;
        }

        private void TakeCell(DataGridViewRow row)
        {
            clsNameValueVisible item = (clsNameValueVisible)row.Tag;
            if (item.Custom)
                item.Name = Convert.ToString(row.Cells[0].Value);
            item.Value = Convert.ToString(row.Cells[1].Value);
        }

        private void AddRow()
        {
            clsNameValueVisible item = new clsNameValueVisible(string.Empty, "0", true, true);
            m_oList.Add(item);
            AddGridRow(item);
        }

        /// <summary>Takes the selected row out when it is a custom one.</summary>
        private void RemoveRow()
        {
            if (grid.CurrentRow == null)
                return;
            clsNameValueVisible item = (clsNameValueVisible)grid.CurrentRow.Tag;
            if (!item.Custom)
                return;
            m_oList.Remove(item);
            grid.Rows.Remove(grid.CurrentRow);
        }
    }

    /// <summary>The dealer discounts: the table of price modifiers, each discount also shown as a share of the list price.</summary>
    public class DiscountTableControl : PriceModTableControl
    {
        private double m_dListPrice;

        public DiscountTableControl()
        {
            grid.Columns.Add("colPercent", "%");
            grid.Columns[2].ReadOnly = true;
        }

        public new void Initialize(bool viewAllModifiers, bool readOnly)
        {
            base.Initialize(viewAllModifiers, readOnly);
        }

        public void LoadList(clsNameValueVisibleList list, double listPrice)
        {
            m_dListPrice = listPrice;
            LoadList(list);
        }

        protected override void AddGridRow(clsNameValueVisible item)
        {
            base.AddGridRow(item);
            double value;
            if (m_dListPrice > 0 && double.TryParse(item.Value, out value) && value > 0)
                grid.Rows[grid.Rows.Count - 1].Cells[2].Value = Math.Round(value / m_dListPrice * 100, 4).ToString(CultureInfo.CurrentCulture);
        }
    }
}
