/*
 * Manages the editable quantity the user selects for each line item, together with a hidden flag
 * copied from the master that says whether decimals are allowed. Loading fills the cell from the
 * selected item, or from unselected plus selected when ForTemplateOption is set, and ticks the
 * row's selection box for positive amounts. ValidData normalises the entry and checks it against
 * the same row's available-quantity and selection columns. SaveData turns the cell back into item
 * or master quantities, taking off the unselected part in template cases, and SetLineItemQuantity
 * spreads a quantity down nested line items.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    public class SQDColSelectedQuantity : SelectedQuoteData
    {
        DataGridViewTextBoxColumn column;
        /// <summary>
        /// Set through the write-only ForTemplateOption property; when true, the cell shows and
        /// saves the combined unselected plus selected quantity.
        /// </summary>
        bool m_bForTemplateOption;

        public SQDColSelectedQuantity() : base()
        {
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnSelectedQuantity";
            column.Width = 100;
            DataGridViewCheckBoxColumn chkHasDecimal = new DataGridViewCheckBoxColumn();
            chkHasDecimal.Name = "columnCanHaveDecimal";

            this.cDataField = new System.Windows.Forms.DataGridViewColumn[] { column, chkHasDecimal };

            this.ReadOnly = false;
            this.Visible = true;
            this.AllowNull = false;
            this.InputWindow = null;
            this.Name = Strings.SelectedQuantity;
            this.Level = SelectedQuoteLevel.LineItem;
            this.InitializeComponent();
        }

        public bool ForTemplateOption
        {
            set
            {
                m_bForTemplateOption = value;
            }
        }

        public override void LoadData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
            if (this.WorkFlow == SelectedQuoteDataWorkFlows.TemplateOptionLineItemMaster)
            {
                // In this workflow only rows tagged as master rows receive the unselected master
                // quantity.
                if ((SelectedQuoteDatLineTypes)r.Tag == SelectedQuoteDatLineTypes.LineItemMaster)
                {
                    if (oUnselLIM != null)
                    {
                        r.Cells[this.DataFieldColumn.Name].Value = oUnselLIM.Quantity;
                    }
                }
            }
            // The decimal flag comes from the unselected master when present, else from the
            // selected one; ValidData reads it back.
            if (oUnselLIM != null)
            {
                r.Cells[this.cDataField[1].Name].Value = oUnselLIM.QuantityCanHaveDecimal;
            }
            else if (oSelLIM != null)
            {
                r.Cells[this.cDataField[1].Name].Value = oSelLIM.QuantityCanHaveDecimal;
            }
        }

        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            if (this.WorkFlow == SelectedQuoteDataWorkFlows.TemplateOptionLineItemMaster)
            {
                return;
            }
            if (m_bForTemplateOption)
            {
                // Example: unselected 4 and selected 6 show 10, and SaveData later takes the 4 off
                // again.
                r.Cells[this.DataFieldColumn.Name].Value = oUnselLI.Quantity + oSelLI.Quantity;
            }
            else
            {
                r.Cells[this.DataFieldColumn.Name].Value = oSelLI.Quantity;
            }
            // A positive amount ticks the selection box; zero leaves it as it was.
            if (float.Parse(r.Cells[this.DataFieldColumn.Name].Value.ToString()) > 0)
            {
                r.Cells["columnSelected"].Value = true;
            }
            // Items already in production get a read-only quantity cell.
            if (oSelLI.productionStatus == ProductionStatus.InProduction)
            {
                r.Cells[this.DataFieldColumn.Name].ReadOnly = true;
            }
        }

        public override void SaveData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
            if (this.WorkFlow == SelectedQuoteDataWorkFlows.TemplateOptionLineItemMaster)
            {
                // The unselected master quantity is taken off the cell value before it is written
                // to each line item and, through SetLineItemQuantity, to the screens below them.
                float fQty = float.Parse(r.Cells[this.DataFieldColumn.Name].Value.ToString());
                fQty -= oUnselLIM.Quantity;
                foreach (clsLineItem oLI in oSelLIM.LineItems)
                {
                    this.SetLineItemQuantity(oLI, fQty, true);
                }
            }
            else
            {
                float fQty = float.Parse(r.Cells[this.DataFieldColumn.Name].Value.ToString());
                if (m_bForTemplateOption)
                {
                    // Example: a cell of 10 with an unselected master of 4 stores 6 on the
                    // selected master.
                    oSelLIM.Quantity = fQty - oUnselLIM.Quantity;
                }
                else
                {
                    // The master keeps its quantity unless the new value is positive or above it;
                    // with a current 5, entering 0 changes nothing.
                    if (fQty > oSelLIM.Quantity || fQty > 0)
                    {
                        oSelLIM.Quantity = fQty;
                    }
                }
            }
        }

        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            if (this.WorkFlow == SelectedQuoteDataWorkFlows.TemplateOptionLineItemMaster)
            {
                return;
            }
            float fQty = float.Parse(r.Cells[this.DataFieldColumn.Name].Value.ToString());
            if (m_bForTemplateOption)
            {
                // Takes off the unselected part so only the selected share is stored.
                fQty -= oUnselLI.Quantity;
            }
            this.SetLineItemQuantity(oSelLI, fQty, true);
            try
            {
                // Assigning the cell to itself throws when the grid has no available-quantity
                // column; in that case the catch also writes the full cell value to the unselected
                // item.
                r.Cells["columnAvailableQuantity"].Value = r.Cells["columnAvailableQuantity"].Value;
            }
            catch
            {
                if (oUnselLI != null)
                {
                    this.SetLineItemQuantity(oUnselLI, float.Parse(r.Cells[this.DataFieldColumn.Name].Value.ToString()), true);
                }
            }
        }

        public override bool ValidData(DataGridViewRow r, object oRestore)
        {
            float fQuantity, fAvailable;
            bool bValidValue = true;
            string sQty = string.Empty;

            // The template master workflow and hidden rows skip all checks; a null cell fails.
            if (this.WorkFlow == SelectedQuoteDataWorkFlows.TemplateOptionLineItemMaster)
            {
                return true;
            }
            if (!r.Visible)
            {
                return true;
            }
            if (r.Cells[this.DataFieldColumn.Name].Value == null)
            {
                return false;
            }
            else
            {
                // Without a previous value, the cell is normalised first. A ticked row with 0
                // takes the available quantity, or 1 when that cannot be read, and is unticked if
                // the result is still 0; a row that is not ticked is set to 0.
                if (oRestore == null)
                {
                    if ((bool)r.Cells["columnSelected"].Value == true)
                    {
                        if (float.Parse(r.Cells[this.DataFieldColumn.Name].Value.ToString()) == 0)
                        {
                            try
                            {
                                r.Cells[this.DataFieldColumn.Name].Value = float.Parse(r.Cells["columnAvailableQuantity"].Value.ToString());
                            }
                            catch
                            {
                                r.Cells[this.DataFieldColumn.Name].Value = 1d;
                            }
                            if (float.Parse(r.Cells[this.DataFieldColumn.Name].Value.ToString()) == 0)
                            {
                                r.Cells["columnSelected"].Value = false;
                            }
                        }
                    }
                    else
                    {
                        r.Cells[this.DataFieldColumn.Name].Value = 0;
                    }
                }
                try
                {
                    fQuantity = float.Parse(r.Cells[this.DataFieldColumn.Name].Value.ToString());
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
                // Stores the parsed float, so later reads see a number rather than the typed text.
                r.Cells[this.cDataField[0].Name].Value = fQuantity;
                if (fQuantity < 0)
                {
                    bValidValue = false;
                    ZALDETIABox.Show(Strings.SelectedQuantityIsNegativeError, Strings.ValidationError, MessageBoxButtons.OK);
                }
                else if (!string.IsNullOrEmpty(sQty))
                {
                    // Digits after the point that are all zeros do not count, so "3.00" passes,
                    // while "2.5" needs the decimal flag to be set.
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
                            bValidValue = false;
                        }
                    }
                }

                // Outside template option the amount may not exceed the available quantity, so 8
                // against 6 fails with a message; an unreadable available value skips this check.
                if (!m_bForTemplateOption)
                {
                    try
                    {
                        fAvailable = float.Parse(r.Cells["columnAvailableQuantity"].Value.ToString());
                        if (fQuantity > fAvailable)
                        {
                            bValidValue = false;
                            ZALDETIABox.Show(Strings.SelectedQuantityGreaterThanAvailableError, Strings.ValidationError, MessageBoxButtons.OK);
                        }
                    }
                    catch
                    {
                    }
                }
                // On failure the previous value, if any, is restored before returning false.
                if (!bValidValue)
                {
                    if (oRestore != null)
                    {
                        r.Cells[this.DataFieldColumn.Name].Value = oRestore;
                    }
                    return false;
                }
                else
                {
                    // An edit from 0 to a non-zero amount ticks the selection box, and an edit to
                    // 0 clears it.
                    if (oRestore != null)
                    {
                        if (float.Parse(oRestore.ToString()) == 0
                            && float.Parse(r.Cells[this.DataFieldColumn.Name].Value.ToString()) != 0)
                        {
                            r.Cells["columnSelected"].Value = true;
                        }
                        else if (oRestore != null
                            && float.Parse(r.Cells[this.DataFieldColumn.Name].Value.ToString()) == 0)
                        {
                            r.Cells["columnSelected"].Value = false;
                        }
                    }
                    return true;
                }
            }
        }

        /// <summary>
        /// Copies the constructor's settings onto the quantity column and keeps the decimal flag
        /// column hidden and read-only.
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

        /// <summary>
        /// Sets the quantity on the given item when forced or when it is a screen, then recurses
        /// into child items without forcing, so below the top level only screens change. For
        /// example, forcing 3 on an item sets it and every nested screen under it to 3, while other
        /// children keep their own quantities.
        /// </summary>
        private void SetLineItemQuantity(clsLineItem LI, float Quantity, bool ForceSetQuantity)
        {
            if (ForceSetQuantity || LI.IsScreen)
            {
                LI.Quantity = Quantity;
            }
            if (LI.LineItems != null)
            {
                foreach (clsLineItem oLI in LI.LineItems)
                {
                    this.SetLineItemQuantity(oLI, Quantity, false);
                }
            }
        }
    }
}
