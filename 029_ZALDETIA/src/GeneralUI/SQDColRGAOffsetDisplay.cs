/*
 * Provides an editable dollar adjustment column for RGA lines, built on the restock logic of
 * SQDColRGARestock. The original price is read from the columnRGAPrice cell through Cur2Dbl, with
 * 0 when that fails. Load and validation end in the base UpdateData, or in ClearData for unticked
 * rows. On load the line item's RestockPct is passed straight in; on validation the dollar entry
 * is first divided by the original price, so UpdateData receives a fraction of that price.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
    public class SQDColRGAOffsetDisplay : SQDColRGARestock
    {
        #region  Method to customize this class
        /// <summary>
        /// Properties are set before InitializeComponent because the override copies them onto the
        /// column.
        /// </summary>
        public SQDColRGAOffsetDisplay()
            : base()
        {
            //put for the data column needed to be populated
            DataGridViewTextBoxColumn column = new DataGridViewTextBoxColumn();
            column.Name = "columnRGAOffsetDisplay";
            column.Width = 100;
            cDataField = new DataGridViewColumn[] { column };

            //put properties
            ReadOnly = false;
            Visible = true;
            AllowNull = false;

            //leave it to null if no input window needed
            InputWindow = null;

            //put the name of the column
            Name = GeneralUIResources.Strings.DollarAdjustment;

            //put the load level of the column
            Level = SelectedQuoteLevel.LineItem;

            InitializeComponent();
        }

        #endregion

        #region Method to process the selected quote data

        /// <summary>
        /// Load ignores this cell's text and hands the stored RestockPct, together with the
        /// original price, to UpdateData.
        /// </summary>
        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            double dOriginalPrice = 0;
            try
            {
                dOriginalPrice = Cur2Dbl(r.Cells["columnRGAPrice"].Value);
            }
            catch
            {
                dOriginalPrice = 0;
            }//catch

            this.UpdateData(r, dOriginalPrice, oSelLI.RestockPct);
        }

        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            //Note: we can't save data to the LienItem class because the value here is different from the value to save.
            // doing this will save a wrong value into the RGA item regardless of LoadData() is executed or not
        }

        /// <summary>
        /// Always returns true. An unticked row goes to ClearData. For a ticked row, an empty or
        /// unparsable entry falls back to oPrevious, or to 0 when that is empty, and the result is
        /// divided by the original price before UpdateData. For example, if Cur2Dbl yields 15 for
        /// the entry and 60 for the price, 0.25 is passed on.
        /// </summary>
        public override bool ValidData(DataGridViewRow r, object oRestore)
        {
            double dPercentRestock = 0;
            double dOriginalPrice = 0;

            try
            {
                dOriginalPrice = Cur2Dbl(r.Cells["columnRGAPrice"].Value);
            }
            catch
            {
                dOriginalPrice = 0;
            }//catch

            // The unboxing cast needs columnSelected to hold a bool.
            if ((bool)r.Cells["columnSelected"].Value)
            {
                if (r.Cells[DataFieldColumn.Name].Value == null ||
                    r.Cells[DataFieldColumn.Name].Value.ToString().Length == 0)
                {
                    if (oPrevious != null && oPrevious.ToString().Length > 0)
                    {
                        dPercentRestock = Convert.ToDouble(oPrevious);
                    }
                    else
                    {
                        dPercentRestock = 0;
                    }
                }
                else
                {
                    try
                    {
                        dPercentRestock = Cur2Dbl(r.Cells[DataFieldColumn.Name].Value);
                    }
                    catch
                    {
                        if (oPrevious != null && oPrevious.ToString().Length > 0)
                        {
                            dPercentRestock = Convert.ToDouble(oPrevious);
                        }
                        else
                        {
                            dPercentRestock = 0;
                        }
                    }
                }

                //calculate the new percent
                try
                {
                    // An original price of 0 sends 0 rather than dividing by zero.
                    if (dOriginalPrice != 0)
                    {
                        dPercentRestock /= dOriginalPrice;
                    }
                    else
                    {
                        dPercentRestock = 0;
                    }
                }
                catch
                {
                    dPercentRestock = 0;
                }

                this.UpdateData(r, dOriginalPrice, dPercentRestock);
            }
            else
            {
                this.ClearData(r);
            }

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
    }
}
