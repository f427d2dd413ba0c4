/*
 * Fills a read-only grid column with how much of a line item is still available, plus a hidden
 * flag saying whether its quantity may hold decimals. The constructor builds both columns and sets
 * the column properties before InitializeComponent copies them onto the grid column. The DataSet
 * constructor adds a table of totals per source item, which LoadData uses to subtract quantity
 * already taken elsewhere. LoadData for masters writes the decimal flag, and ValidData reads that
 * flag back when it checks decimal input.
 */
using System;
using System.Windows.Forms;
using System.Data;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    public class SQDColAvailableQuantity : SelectedQuoteData
    {
        DataGridViewTextBoxColumn column;
        /// <summary>
        /// Optional totals table that only the DataSet constructor sets; while it stays null,
        /// LoadData shows the unselected quantity unchanged.
        /// </summary>
        DataSet dsSums;

        public SQDColAvailableQuantity() : base()
        {
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnAvailableQuantity";
            column.Width = 100;
            // Hidden second column holding the decimal flag; it has the same name as the flag
            // column built by the selected-quantity column.
            DataGridViewCheckBoxColumn chkHasDecimal = new DataGridViewCheckBoxColumn();
            chkHasDecimal.Name = "columnCanHaveDecimal";

            this.cDataField = new System.Windows.Forms.DataGridViewColumn[] { column, chkHasDecimal };

            this.ReadOnly = true;
            this.Visible = true;
            this.AllowNull = false;
            this.InputWindow = null;
            this.Name = Strings.AvailableQuantity;
            this.Level = SelectedQuoteLevel.LineItem;
            this.InitializeComponent();
        }

        public SQDColAvailableQuantity(DataSet ds) : this()
        {
            dsSums = ds;
        }

        public override void LoadData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
            // In the template-option master workflow only rows tagged as master rows get the
            // unselected master quantity; other rows keep what they hold.
            if (this.WorkFlow == SelectedQuoteDataWorkFlows.TemplateOptionLineItemMaster)
            {
                if (oUnselLIM != null && (SelectedQuoteDatLineTypes)r.Tag == SelectedQuoteDatLineTypes.LineItemMaster)
                {
                    r.Cells[this.DataFieldColumn.Name].Value = oUnselLIM.Quantity;
                }
            }
            // The decimal flag is taken from the selected master whatever the workflow.
            r.Cells[this.cDataField[1].Name].Value = oSelLIM.QuantityCanHaveDecimal;
        }

        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            if (this.WorkFlow == SelectedQuoteDataWorkFlows.TemplateOptionLineItemMaster)
            {
                return;
            }
            // A quantity is shown only when an unselected item exists and is not the same object
            // as the selected one; otherwise the cell is cleared to null.
            if (oUnselLI != null && oUnselLI != oSelLI)
            {
                r.Cells[this.DataFieldColumn.Name].Value = oUnselLI.Quantity;
                if (dsSums != null)
                {
                    // Each totals row whose source matches the selected item's source overrides
                    // the value: the row's second column is the total already taken, and the
                    // selected item's own share is added back. Example: unselected 10, total 7,
                    // selected 3 gives 10 - (7 - 3) = 6.
                    foreach (DataRow oRow in dsSums.Tables[0].Rows)
                    {
                        // Rows missing a source or usage value are skipped, so the Guid cast and
                        // the parse below never see them.
                        if (oRow["SourceLineItem"] != DBNull.Value && oRow["Used"] != DBNull.Value)
                        {
                            Guid gLineItemGuid = (Guid)oRow["SourceLineItem"];
                            float iQuantity = float.Parse(oRow[1].ToString());
                            if (gLineItemGuid == oSelLI.SourceLineItem)
                            {
                                r.Cells[this.DataFieldColumn.Name].Value = oUnselLI.Quantity - (iQuantity - oSelLI.Quantity);
                            }
                        }
                    }
                }
            }
            else
            {
                r.Cells[this.DataFieldColumn.Name].Value = null;
            }
        }

        public override void SaveData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
        }

        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
        }

        public override bool ValidData(DataGridViewRow r, object oRestore)
        {
            float fQtyChanged;
            bool bRightValue = true;
            string sQty = string.Empty;
            // With the read-only setting from the constructor, an edit is undone to the previous
            // value and accepted.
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
                if (r.Cells[this.DataFieldColumn.Name].Value == null)
                {
                    return false;
                }
                else
                {
                    // The entry is compared with the selected-quantity cell of the same row, so
                    // that column has to exist in the grid.
                    float fChecked = float.Parse(r.Cells["columnSelectedQuantity"].Value.ToString());
                    try
                    {
                        fQtyChanged = float.Parse(r.Cells[this.DataFieldColumn.Name].Value.ToString());
                        sQty = r.Cells[this.DataFieldColumn.Name].Value.ToString();
                    }
                    catch
                    {
                        if (oRestore != null)
                        {
                            r.Cells[this.DataFieldColumn.Name].Value = oRestore;
                        }
                        return false;
                    }
                    // Writes the parsed number back so the cell holds a float rather than the
                    // typed text.
                    r.Cells[this.cDataField[0].Name].Value = fQtyChanged;
                    // Fails when negative or below the row's selected quantity, e.g. available 2
                    // with selected 5.
                    if (fQtyChanged < 0)
                    {
                        bRightValue = false;
                    }
                    else if (fChecked > fQtyChanged)
                    {
                        bRightValue = false;
                    }
                    else if (!string.IsNullOrEmpty(sQty))
                    {
                        // Digits after the point count only when they are not all zeros: "3" and
                        // "3.00" pass, while "2.50" needs the hidden decimal flag to be true.
                        bool bHasDecimal = true;
                        string[] sNumbers = sQty.Split('.');
                        if (sNumbers.Length == 1)
                        {
                            bHasDecimal = false;
                        }
                        else if (sNumbers[1].Trim('0').Length == 0)
                        {
                            bHasDecimal = false;
                        }
                        if (bHasDecimal)
                        {
                            if (!(bool)r.Cells[this.cDataField[1].Name].Value)
                            {
                                bRightValue = false;
                            }
                        }
                    }
                    if (!bRightValue)
                    {
                        if (oRestore != null)
                        {
                            r.Cells[this.DataFieldColumn.Name].Value = oRestore;
                        }
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }
            }
        }

        /// <summary>
        /// Copies the constructor's settings onto the grid column and keeps the flag column hidden
        /// and read-only, so those settings have to be assigned before this runs.
        /// </summary>
        public override void InitializeComponent()
        {
            base.InitializeComponent();
            this.DataFieldColumn.ReadOnly = this.ReadOnly;
            this.DataFieldColumn.Visible = this.Visible;
            this.DataFieldColumn.HeaderText = this.Name;
            this.cDataField[1].ReadOnly = true;
            this.cDataField[1].Visible = false;
        }
    }
}
