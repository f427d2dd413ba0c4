/*
 * Builds the credit-memo columns of a selected-quote grid: a selected quantity with a hidden
 * decimal-allowed flag, a computed net, reason and responsibility code pick lists, and a credit
 * amount. Each class derives from SelectedQuoteData, puts its grid columns in cDataField, sets its
 * properties, then calls InitializeComponent, and overrides LoadData, SaveData and ValidData to
 * move values between a DataGridViewRow and line items. The classes reach each other only through
 * cells looked up by column name, so names such as columnSelectedQuantity, columnCreditAmt,
 * columnPrice, columnDiscount, columnRestockPct and columnNet must stay in step. Editing the
 * quantity can rewrite the credit amount, and both edits refresh the net through
 * CreditColumnNet.CalculateNet.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;
using System.Globalization;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Editable quantity column paired with a hidden check box column. cDataField[0] holds the
    /// quantity and cDataField[1] holds the flag that says whether the quantity may have a
    /// fractional part.
    /// </summary>
    public class CreditColumnSelectedQuantity : SelectedQuoteData
    {
        DataGridViewTextBoxColumn column;

        public CreditColumnSelectedQuantity()
            : base()
        {
            #region
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnSelectedQuantity";
            column.Width = 80;
            // Check box column for the decimal flag. LoadData fills it from the line item master,
            // and InitializeComponent makes it read-only and hidden.
            DataGridViewCheckBoxColumn column_can_decimal = new DataGridViewCheckBoxColumn();
            column_can_decimal.Name = "columnCanHaveDecimal";
            #endregion

            #region
            // The order of this array is relied on: ValidData reads index 0 as the quantity, and
            // LoadData and ValidData read index 1 as the decimal flag.
            cDataField = new DataGridViewColumn[] { column, column_can_decimal };
            ReadOnly = false;
            Visible = true;
            AllowNull = false;
            InputWindow = null;
            Name = GeneralUIResources.Strings.SelectedQty;
            Level = SelectedQuoteLevel.LineItem;
            #endregion

            // Runs last because the override copies ReadOnly, Visible and Name onto the column, so
            // they must already be set.
            InitializeComponent();
        }

        #region Method to process the selected quote data

        /// <summary>
        /// Master-level load fills only the decimal flag. It takes the flag from the unselected
        /// master when that is present and otherwise from the selected one; with both null the flag
        /// cell is left as it is.
        /// </summary>
        public override void LoadData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
            if (oUnselLIM != null)
            {
                r.Cells[cDataField[1].Name].Value = oUnselLIM.QuantityCanHaveDecimal;
            }
            else if (oSelLIM != null)
            {
                r.Cells[cDataField[1].Name].Value = oSelLIM.QuantityCanHaveDecimal;
            }
        }
        
        /// <summary>
        /// Line-item load copies the selected quantity into the cell, then ticks columnSelected
        /// when that quantity is above zero. A quantity of zero leaves the check box untouched
        /// rather than clearing it.
        /// </summary>
        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            r.Cells[DataFieldColumn.Name].Value = oSelLI.Quantity;

            // The value is read back from its text with float.Parse, so the current culture's
            // decimal separator applies.
            if (float.Parse(r.Cells[DataFieldColumn.Name].Value.ToString()) > 0)
            {
                r.Cells["columnSelected"].Value = true;
            }
        }

        /// <summary>
        /// Both SaveData overloads parse the cell text with float.Parse, so text that is not a
        /// number raises FormatException here instead of being skipped.
        /// </summary>
        public override void SaveData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
            oSelLIM.Quantity = float.Parse(r.Cells[DataFieldColumn.Name].Value.ToString());
        }

        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            oSelLI.Quantity = float.Parse(r.Cells[DataFieldColumn.Name].Value.ToString());
        }

        /// <summary>
        /// Returns false, and puts oRestore back into the cell when it is not null, if the quantity
        /// is missing, not a number, negative, fractional while the hidden flag forbids it, or
        /// above columnAvailableQuantity. On success it may tick or untick columnSelected and
        /// refresh columnCreditAmt and the net.
        /// </summary>
        public override bool ValidData(DataGridViewRow r, object oRestore)
        {
            float fQuantity;
            float fAvail;
            bool bReturn = true;

            string strQty = string.Empty;

            if (r.Cells[DataFieldColumn.Name].Value == null)
            {
                if (oRestore != null)
                {
                    r.Cells[DataFieldColumn.Name].Value = oRestore;
                }

                return false;
            }

            // With no prior value, the selection check box drives the quantity. A ticked row with
            // quantity 0 takes the available quantity, or 1.0 if that cell cannot be parsed, and
            // an unticked row is set to 0. For example, a ticked row with available quantity 12
            // and quantity 0 becomes 12.
            if (oRestore == null)
            {
                if ((bool)r.Cells["columnSelected"].Value)
                {
                    if (float.Parse(r.Cells[DataFieldColumn.Name].Value.ToString()) == 0)
                    {
                        try
                        {
                            r.Cells[DataFieldColumn.Name].Value = float.Parse(r.Cells["columnAvailableQuantity"].Value.ToString());
                        }
                        catch
                        {
                            r.Cells[DataFieldColumn.Name].Value = 1.0;
                        }
                    }
                }
                else
                {
                    r.Cells[DataFieldColumn.Name].Value = 0;
                }
            }//if

            try
            {
                // Parsing happens after the defaults above so they are checked like typed values.
                // Only FormatException is caught here, and strQty keeps the text for the decimal
                // test below.
                fQuantity = float.Parse(r.Cells[DataFieldColumn.Name].Value.ToString());
                strQty = r.Cells[DataFieldColumn.Name].Value.ToString();
            }
            catch (FormatException)
            {
                if (oRestore != null)
                {
                    r.Cells[DataFieldColumn.Name].Value = oRestore;
                }

                return false;
            }

            // Writes the parsed float into the cell named by cDataField[0]; strQty has already
            // kept the text as typed, so the decimal test still sees "3.5" rather than the number.
            r.Cells[cDataField[0].Name].Value = fQuantity;
            if (fQuantity < 0)
            {
                bReturn = false;
            }
            else if (!string.IsNullOrEmpty(strQty))
            {
                bool bCheck = true;
                // Decimal test on the typed text: "3" and "3.00" pass as whole, "3.5" fails when
                // the hidden flag is false. A fraction of only zeros, or an empty one after a
                // trailing point, counts as whole.
                string[] strSplit = strQty.Split('.');
                if (strSplit.Length == 1)
                {
                    bCheck = false;
                }
                else if (strSplit[1].Trim('0').Length == 0)
                {
                    bCheck = false;
                }

                // The unboxing cast needs the hidden flag cell to hold a bool, which the
                // master-level LoadData supplies.
                if (bCheck && !(bool)r.Cells[cDataField[1].Name].Value)
                {
                    bReturn = false;
                }
            }


            // The availability limit applies only when columnAvailableQuantity parses; any failure
            // there skips the check. With 3 available, a quantity of 5 fails.
            try
            {
                fAvail = float.Parse(r.Cells["columnAvailableQuantity"].Value.ToString());

                if (fQuantity > fAvail)
                {
                    bReturn = false;
                }
            }
            catch
            {
                //ignore error
            }//catch

            // All rejections above meet here, so the restore of oRestore happens in one place.
            if (!bReturn)
            {
                if (oRestore != null)
                {
                    r.Cells[DataFieldColumn.Name].Value = oRestore;
                }
                return false;
            }

            // Runs only when a prior value exists. A change from 0 to non-zero ticks the row, a
            // change to 0 unticks it, and other changes leave the check box alone.
            if (oRestore != null && float.Parse(oRestore.ToString()) == 0 &&
                float.Parse(r.Cells[DataFieldColumn.Name].Value.ToString()) != 0)
            {
                r.Cells["columnSelected"].Value = true;
            }
            else if (oRestore != null && float.Parse(r.Cells[DataFieldColumn.Name].Value.ToString()) == 0)
            {
                r.Cells["columnSelected"].Value = false;
            }//if

            //calculate net and update that box if it's empty
            double price = 0, creditAmt = 0;
            // If columnPrice does not parse, price stays 0 and the computed credit amount is 0.
            this.Dol2Val(r.Cells["columnPrice"].Value.ToString(), ref price);
            creditAmt = fQuantity * price;
            // The credit amount is rewritten only when it is blank or "$0.00" (set), or still
            // equals the old quantity times price formatted as currency (set2). An amount typed by
            // hand therefore survives a quantity change.
            bool set = (r.Cells["columnCreditAmt"].Value == null ||
                r.Cells["columnCreditAmt"].Value.ToString() == "$0.00" ||
                r.Cells["columnCreditAmt"].Value.ToString() == "");

            // The cast unboxes oRestore, so it must hold a float. Example: with price $10.00, old
            // quantity 2 and amount $20.00, the values match, so changing the quantity to 3 writes
            // $30.00 and recomputes the net.
            double oldPrice = oRestore == null ? 0 : (float)oRestore * price;
            bool set2 =  (!set && r.Cells["columnCreditAmt"].Value.ToString() == oldPrice.ToString("C"));

            if (set || set2)
            {
                r.Cells["columnCreditAmt"].Value = creditAmt.ToString("C");
                CreditColumnNet.CalculateNet(r);
            }

            return true;
        }

        /// <summary>
        /// Delegates to the shared static parser in CreditColumnNet.
        /// </summary>
        private bool Dol2Val(string DollarString, ref double Value)
        {
            return CreditColumnNet.Dol2Val(DollarString, ref Value);
        }
        #endregion


        /// <summary>
        /// Copies the base properties onto the quantity column, then forces the decimal flag column
        /// to be read-only and hidden, since it only carries data for ValidData.
        /// </summary>
        public override void InitializeComponent()
        {
            base.InitializeComponent();

            DataFieldColumn.ReadOnly = base.ReadOnly;
            DataFieldColumn.Visible = base.Visible;
            DataFieldColumn.HeaderText = Name;

            cDataField[1].ReadOnly = true;
            cDataField[1].Visible = false;
        }
    }

    /// <summary>
    /// Read-only computed column. Its value is recomputed on load and on its own validation, and
    /// the quantity and credit amount columns also call its static CalculateNet.
    /// </summary>
    public class CreditColumnNet : SelectedQuoteData
    {


        #region  Method to customize this class
        public CreditColumnNet()
            : base()
        {
            //put for the data column needed to be populated
            DataGridViewTextBoxColumn column = new DataGridViewTextBoxColumn();
            column.Name = "columnNet";
            column.Width = 75;
            cDataField = new DataGridViewColumn[] { column };

            //put properties
            ReadOnly = true;
            Visible = true;
            AllowNull = true;

            //leave it to null if no input window needed
            InputWindow = null;

            //put the name of the column
            Name = GeneralUIResources.Strings.Net;

            //put the load level of the column
            Level = SelectedQuoteLevel.LineItem;

            InitializeComponent();
        }


        #endregion

        #region Method to process the selected quote data

        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            CalculateNet(r);
        }

        /// <summary>
        /// Nothing is saved because the net is derived from other cells.
        /// </summary>
        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            //leave it blank
        }

        /// <summary>
        /// Always valid; validation only recomputes the net.
        /// </summary>
        public override bool ValidData(DataGridViewRow r, object oRestore)
        {
            CalculateNet(r);
            return true;
        }

        #endregion

        public override void InitializeComponent()
        {
            base.InitializeComponent();
            DataFieldColumn.ReadOnly = base.ReadOnly;
            DataFieldColumn.Visible = base.Visible;
            DataFieldColumn.HeaderText = Name;
        }

        /// <summary>
        /// Reads columnCreditAmt, columnDiscount and columnRestockPct; if any of them is null it
        /// returns true and leaves columnNet unchanged. If all three parse, it writes the net in
        /// currency format and returns true; otherwise it clears columnNet and returns false.
        /// </summary>
        public static bool CalculateNet(DataGridViewRow r)
        {
            double creditAmount = 0;
            double discount = 0;
            double restock = 0;

            string creditAmountString = null;
            string discountString = null;
            string restockString = null;

            if (r.Cells["columnCreditAmt"].Value != null && 
                r.Cells["columnDiscount"].Value != null &&
                r.Cells["columnRestockPct"].Value != null)
            {
                creditAmountString = r.Cells["columnCreditAmt"].Value.ToString();
                discountString = r.Cells["columnDiscount"].Value.ToString();
                restockString = r.Cells["columnRestockPct"].Value.ToString();
            }
            else
            {
                return true;
            }

            if (Dol2Val(creditAmountString, ref creditAmount) && Pct2Val(discountString, ref discount) && Pct2Val(restockString, ref restock))
            {
                double net = creditAmount;

                // Both deductions are taken from the gross credit amount, not compounded: $100.00
                // with "10%" and "5%" gives 100 - 10 - 5 = $85.00.
                net -= (creditAmount * discount);
                net -= (creditAmount * restock);

                r.Cells["columnNet"].Value = net.ToString("C");   
                return true;
            }
            else
            {
                r.Cells["columnNet"].Value = "";
                return false;
            }
        }

        /// <summary>
        /// Parses currency text with NumberStyles.Currency under the current culture, so currency
        /// symbols and group separators are accepted. Null counts as 0 and succeeds. Any parse
        /// failure, including an empty string, returns false and leaves Value as it was passed in.
        /// </summary>
        public static bool Dol2Val(string DollarString, ref double Value)
        {
            if (DollarString == null)
            {
                Value = 0;
                return true;
            }
            try
            {
                //convert to double
                Value = Double.Parse(DollarString, NumberStyles.Currency);
                return true;
            }
            catch
            {
                return false;
            }
        }

        static bool Pct2Val(string PercentString, ref double Value)
        {
            if (PercentString == null)
            {
                Value = 0;
                return true;
            }
            string temp = PercentString.Replace("%", "").Replace(" ", "");
            try
            {
                Value = Convert.ToDouble(temp) / 100.0;
                return true;
            }
            catch
            {
                return false;
            }
        }
    }

    /// <summary>
    /// Pick list of reason codes. The display text "Code - Description - DiscountPct%" is built the
    /// same way in the constructor, LoadData, SaveData and ValidData, and it is the only key back
    /// to a ReasonCode, so all four must keep the same format.
    /// </summary>
    public class CreditColumnReasonCode : SelectedQuoteData
    {
        DataGridViewComboBoxColumn column;
        /// <summary>
        /// After construction this holds only the codes allowed on credit memos.
        /// </summary>
        ZALDETIA.CommonLibrary.ReasonCodeList oRCList;

        public CreditColumnReasonCode(ZALDETIA.CommonLibrary.ReasonCodeList oRCList)
            : base()
        {
            this.column = new DataGridViewComboBoxColumn();
            this.column.FlatStyle = FlatStyle.Flat;
            this.column.Name = "columnReasonCode";
            this.oRCList = oRCList;
            this.column.Width = 278;

            // The blank first item lets a row have no reason code, which SaveData stores as -1.
            this.column.Items.Add("");

            ZALDETIA.CommonLibrary.ReasonCodeList oRCLFiltered = new ZALDETIA.CommonLibrary.ReasonCodeList();
            foreach (ZALDETIA.CommonLibrary.ReasonCode oRC in oRCList)
            {
                if (oRC.AllowOnCreditMemo)
                {
                    this.column.Items.Add(oRC.Code + " - " + oRC.Description + " - " + oRC.DiscountPct.ToString() + "%");
                    oRCLFiltered.Add(oRC);
                }
            }
            // Replacing the field with the filtered list makes later lookups ignore codes that are
            // not allowed on credit memos.
            this.oRCList = oRCLFiltered;

            // oPrevious defaults to the first real code when there is one; otherwise it is the
            // blank item.
            if (this.column.Items.Count > 1)
            {
                this.oPrevious = this.column.Items[1];
            }
            else
            {
                this.oPrevious = this.column.Items[0];
            }

            //the column to display this on
            cDataField = new DataGridViewColumn[] { column };

            //put properties
            ReadOnly = false;
            Visible = true;
            AllowNull = true;

            //leave it to null if no input window needed
            InputWindow = null;

            //put the name of the column
            Name = GeneralUIResources.Strings.ReasonCode;

            //put the load level of the column
            Level = SelectedQuoteLevel.LineItem;

            this.InitializeComponent();
        }

        /// <summary>
        /// Starts from oPrevious, then shows the matching code when ReasonCode is not -1. An ID
        /// missing from the filtered list leaves the default, and -1 shows the blank item.
        /// </summary>
        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            r.Cells[DataFieldColumn.Name].Value = this.oPrevious;

            if (oSelLI.ReasonCode != -1)
            {
                try
                {
                    foreach (ZALDETIA.CommonLibrary.ReasonCode oRC in this.oRCList)
                    {
                        if (oRC.ID == oSelLI.ReasonCode)
                        {
                            r.Cells[DataFieldColumn.Name].Value = oRC.Code + " - " + oRC.Description + " - " + oRC.DiscountPct.ToString() + "%";
                        }
                    }
                }
                catch
                {
                    r.Cells[DataFieldColumn.Name].Value = this.oPrevious;
                }
            }
            else
            {
                r.Cells[DataFieldColumn.Name].Value = "";
            }
        }
        /// <summary>
        /// A blank or null cell stores -1. Otherwise it stores the ID of the code whose display
        /// text matches, with the last match winning; text with no match leaves ReasonCode
        /// unchanged.
        /// </summary>
        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            if (r.Cells[DataFieldColumn.Name].Value == null || r.Cells[DataFieldColumn.Name].Value.ToString() == "")
            {
                oSelLI.ReasonCode = -1;
            }
            else
            {
                foreach (ZALDETIA.CommonLibrary.ReasonCode oRC in this.oRCList)
                {
                    if (oRC.Code + " - " + oRC.Description + " - " + oRC.DiscountPct.ToString() + "%" == r.Cells[DataFieldColumn.Name].Value.ToString())
                    {
                        oSelLI.ReasonCode = oRC.ID;
                    }
                }
            }
        }

        /// <summary>
        /// Always valid. When a code is chosen and columnGLCode is empty, it copies that code's
        /// GLCode into the cell; a GL code already present is kept even if the reason changes.
        /// </summary>
        public override bool ValidData(DataGridViewRow r, object oRestore)
        {
            if (r.Cells[DataFieldColumn.Name].Value != null && r.Cells[DataFieldColumn.Name].Value.ToString() != "")
            {
                //if the GLCode is not assigned yet, assign it
                if (r.Cells["columnGLCode"].Value == null || r.Cells["columnGLCode"].Value.ToString().Length == 0)
                {
                    foreach (ZALDETIA.CommonLibrary.ReasonCode oRC in this.oRCList)
                    {
                        if (oRC.Code + " - " + oRC.Description + " - " + oRC.DiscountPct.ToString() + "%" == r.Cells[DataFieldColumn.Name].Value.ToString())
                        {
                            r.Cells["columnGLCode"].Value = oRC.GLCode;
                            break;
                        }
                    }
                }
            }
            return true;
        }

        public override void InitializeComponent()
        {
            base.InitializeComponent();
            DataFieldColumn.ReadOnly = base.ReadOnly;
            DataFieldColumn.Visible = base.Visible;
            DataFieldColumn.HeaderText = Name;
        }
    }

    /// <summary>
    /// Same pattern as the reason code column, but every code is listed and the display text "Code
    /// - Description" is the key used in LoadData and SaveData.
    /// </summary>
    public class CreditColumnResponsibilityCode : SelectedQuoteData
    {
        DataGridViewComboBoxColumn column;
        ZALDETIA.CommonLibrary.ResponsibilityCodeList oRCList;

        public CreditColumnResponsibilityCode(ZALDETIA.CommonLibrary.ResponsibilityCodeList oRCList)
            : base()
        {
            this.column = new DataGridViewComboBoxColumn();
            this.column.FlatStyle = FlatStyle.Flat;
            this.column.Name = "columnResponsiblityCode";
            this.oRCList = oRCList;
            this.column.Width = 150;

            this.column.Items.Add("");

            foreach (ZALDETIA.CommonLibrary.ResponsibilityCode oRC in this.oRCList)
            {
                this.column.Items.Add(oRC.Code + " - " + oRC.Description);
            }

            // oPrevious becomes the first real code when one exists, otherwise the blank item.
            if (this.column.Items.Count > 1)
            {
                this.oPrevious = this.column.Items[1];
            }
            else
            {
                this.oPrevious = this.column.Items[0];
            }

            //the column to display this on
            cDataField = new DataGridViewColumn[] { column };

            //put properties
            ReadOnly = false;
            Visible = true;
            AllowNull = true;

            //leave it to null if no input window needed
            InputWindow = null;

            //put the name of the column
            Name = GeneralUIResources.Strings.ResponsibilityCode;

            //put the load level of the column
            Level = SelectedQuoteLevel.LineItem;

            this.InitializeComponent();
        }

        /// <summary>
        /// Defaults to oPrevious; -1 shows blank, and an ID that is not found keeps the default.
        /// </summary>
        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            r.Cells[DataFieldColumn.Name].Value = this.oPrevious;

            if (oSelLI.ResponsibilityCode != -1)
            {
                try
                {
                    foreach (ZALDETIA.CommonLibrary.ResponsibilityCode oRC in this.oRCList)
                    {
                        if (oRC.ID == oSelLI.ResponsibilityCode)
                        {
                            r.Cells[DataFieldColumn.Name].Value = oRC.Code + " - " + oRC.Description;
                        }
                    }
                }
                catch
                {
                    r.Cells[DataFieldColumn.Name].Value = this.oPrevious;
                }
            }
            else
            {
                r.Cells[DataFieldColumn.Name].Value = "";
            }
        }
        /// <summary>
        /// A blank cell stores -1. Otherwise it stores the ID of the last code whose text matches;
        /// no match leaves ResponsibilityCode unchanged.
        /// </summary>
        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            if (r.Cells[DataFieldColumn.Name].Value == null || r.Cells[DataFieldColumn.Name].Value.ToString() == "")
            {
                oSelLI.ResponsibilityCode = -1;
            }
            else
            {
                foreach (ZALDETIA.CommonLibrary.ResponsibilityCode oRC in this.oRCList)
                {
                    if (oRC.Code + " - " + oRC.Description == r.Cells[DataFieldColumn.Name].Value.ToString())
                    {
                        oSelLI.ResponsibilityCode = oRC.ID;
                    }
                }
            }
        }

        /// <summary>
        /// Any selection, including blank, is accepted.
        /// </summary>
        public override bool ValidData(DataGridViewRow r, object oRestore)
        {
            //do nothing
            return true;
        }

        public override void InitializeComponent()
        {
            base.InitializeComponent();
            DataFieldColumn.ReadOnly = base.ReadOnly;
            DataFieldColumn.Visible = base.Visible;
            DataFieldColumn.HeaderText = Name;
        }
    }


    /// <summary>
    /// Editable extended credit amount. Load shows dealer price times quantity, save turns the
    /// amount back into a unit price, and validation caps it at columnPrice times the selected
    /// quantity and refreshes the net.
    /// </summary>
    public class CreditColumnCreditAmount : SelectedQuoteData
    {
        DataGridViewTextBoxColumn column;
        /// <summary>
        /// Scratch value shared by the methods; each call overwrites it before use.
        /// </summary>
        double m_dValue;

        public CreditColumnCreditAmount()
            : base()
        {
            #region
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnCreditAmt";
            column.Width = 85;
            #endregion

            #region
            cDataField = new DataGridViewColumn[] { column };
            ReadOnly = false;
            Visible = true;
            AllowNull = true;
            InputWindow = null;
            Name = GeneralUIResources.Strings.CreditAmount;
            Level = SelectedQuoteLevel.LineItem;
            #endregion

            InitializeComponent();
        }

        #region Method to process the selected quote data

        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            // Example: dealer price 12.5 and quantity 4 show $50.00 in the current culture's
            // currency format.
            m_dValue = oSelLI.DealerPrice * oSelLI.Quantity;
            r.Cells[DataFieldColumn.Name].Value = m_dValue.ToString("C");
        }

        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            //if the selected quantity is 0 then the amount is also 0
            if (!Dol2Val(r.Cells[DataFieldColumn.Name].Value.ToString(), ref m_dValue))
            {
                // An amount that does not parse is saved as 0.
                m_dValue = 0;
            }

            // Parsed as float, so a decimal quantity such as "2.5" is accepted.
            float iSelectedQty = float.Parse(r.Cells["columnSelectedQuantity"].Value.ToString());

            // The unit price is the amount divided by the quantity and is written to both
            // DealerPrice and CustomerPrice, so $30.00 over 4 gives 7.5. A quantity of 0 or less
            // sets both to 0 instead of dividing.
            if (iSelectedQty > 0)
            {
                oSelLI.DealerPrice = (m_dValue) / iSelectedQty;
                oSelLI.CustomerPrice = (m_dValue) / iSelectedQty;
            }
            else
            {
                oSelLI.DealerPrice = 0;
                oSelLI.CustomerPrice = 0;
            }
        }

        /// <summary>
        /// A null cell is valid. Otherwise the amount must parse and be at most columnPrice times
        /// columnSelectedQuantity: price $10.00 and quantity 3 allow up to $30.00, so $35.00 fails.
        /// A valid amount is rewritten in currency format and an invalid one is cleared. Either way
        /// the net is recomputed, and with the cleared amount the parse fails, so columnNet is
        /// blanked too.
        /// </summary>
        public override bool ValidData(DataGridViewRow r, object oRestore)
        {
            bool bValid = false;

            if (r.Cells[DataFieldColumn.Name].Value != null)
            {
                bValid = Dol2Val(r.Cells[DataFieldColumn.Name].Value.ToString(), ref m_dValue);
                if (bValid)
                {
                    //make sure price does not exceed the original total
                    double dPrice = 0;
                    // If columnPrice does not parse, dPrice stays 0 and any positive amount fails.
                    Dol2Val(r.Cells["columnPrice"].Value.ToString(), ref dPrice);
                    float iQuantity = 0;
                    iQuantity = float.Parse(r.Cells["columnSelectedQuantity"].Value.ToString());
                    dPrice *= iQuantity;

                    bValid = (m_dValue <= dPrice);
                }
            }
            else
            {
                bValid = true;
            }

            if (bValid)
            {
                if (r.Cells[DataFieldColumn.Name].Value != null)
                {
                    // Reformats the parsed value, so typed "30" becomes $30.00.
                    r.Cells[DataFieldColumn.Name].Value = m_dValue.ToString("C");
                }
                CalculateNet(r);
            }
            else
            {
                r.Cells[DataFieldColumn.Name].Value = "";
                CalculateNet(r);
            }

            return bValid;
        }

        private bool CalculateNet(DataGridViewRow r)
        {
            return CreditColumnNet.CalculateNet(r);
        }

        private bool Dol2Val(string DollarString, ref double Value)
        {
            return CreditColumnNet.Dol2Val(DollarString, ref Value);
        }
        private bool Pct2Val(string PercentString, ref double Value)
        {
            if (PercentString == null)
            {
                Value = 0;
                return true;
            }
            string temp = PercentString.Replace("%", "").Replace(" ", "");
            try
            {
                Value = Convert.ToDouble(temp) / 100.0;
                return true;
            }
            catch
            {
                return false;
            }
        }

        #endregion


        #region  Method to customize this class
        public override void InitializeComponent()
        {
            base.InitializeComponent();
            DataFieldColumn.ReadOnly = base.ReadOnly;
            DataFieldColumn.Visible = base.Visible;
            DataFieldColumn.HeaderText = Name;
        }

        #endregion

    }
}
