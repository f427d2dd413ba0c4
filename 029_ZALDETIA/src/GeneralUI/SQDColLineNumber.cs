/*
 * Shows a read-only line number that can be built by two loads on the same row: the master load
 * writes the master's display number, and the line item load appends a dash and the item's own
 * number. The line item load appends to whatever the cell already holds, so when no master number
 * was written first the text starts with the dash. Items with zero or negative quantity show an
 * empty number.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    public class SQDColLineNumber : SelectedQuoteData
    {
        DataGridViewTextBoxColumn column;

        public SQDColLineNumber() : base()
        {
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnLineNumber";
            column.Width = 75;
            this.cDataField = new System.Windows.Forms.DataGridViewColumn[] { column };

            this.ReadOnly = true;
            this.Visible = true;
            this.AllowNull = false;
            this.InputWindow = null;
            this.Name = Strings.LineNumber;
            this.Level = SelectedQuoteLevel.LineItem;
            this.InitializeComponent();
        }

        public override void LoadData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
            // Masters without line items leave the cell unchanged.
            if (oSelLIM.LineItems.Count > 0)
            {
                r.Cells[this.DataFieldColumn.Name].Value = oSelLIM.NumberForDisplay;
            }
        }

        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            if (oSelLI.Quantity > 0)
            {
                DataGridViewCell cLineNumber = r.Cells[this.DataFieldColumn.Name];
                // Example: master number 4 and item number 2 give "4-2"; a null cell gives "-2".
                cLineNumber.Value = cLineNumber.Value?.ToString() + "-" + oSelLI.Number.ToString();
            }
            else
            {
                r.Cells[this.DataFieldColumn.Name].Value = string.Empty;
            }
        }

        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
        }

        public override bool ValidData(DataGridViewRow r, object oRestore)
        {
            // With the read-only setting from the constructor, an edit is reverted and accepted.
            if (this.ReadOnly)
            {
                if (oRestore != null)
                {
                    r.Cells[this.DataFieldColumn.Name].Value = oRestore;
                }
                return true;
            }
            else
            {
                if (r.Cells[this.DataFieldColumn.Name].Value == null || r.Cells[this.DataFieldColumn.Name].Value.ToString() == "")
                {
                    return false;
                }
                // Every dash-separated part has to parse as an integer: "4-2" passes, while "4-a"
                // or "4-" restores the previous value and fails.
                string[] sLineNumber = r.Cells[this.DataFieldColumn.Name].Value.ToString().Split('-');
                if (sLineNumber != null)
                {
                    try
                    {
                        foreach (string s in sLineNumber)
                        {
                            int.Parse(s);
                        }
                    }
                    catch
                    {
                        if (oRestore != null)
                        {
                            r.Cells[this.DataFieldColumn.Name].Value = oRestore;
                        }
                        return false;
                    }
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        public override void InitializeComponent()
        {
            base.InitializeComponent();
            this.DataFieldColumn.ReadOnly = this.ReadOnly;
            this.DataFieldColumn.Visible = this.Visible;
            this.DataFieldColumn.HeaderText = this.Name;
        }
    }
}
