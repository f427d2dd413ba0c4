/*
 * Provides an editable percent adjustment column for RGA lines, built on SQDColRGARestock. The
 * original price comes from the columnRGAPrice cell through Cur2Dbl, falling back to 0. Load and
 * validation pass it, with a restock value, to the base UpdateData, or call ClearData for unticked
 * rows. Unlike the dollar adjustment column, the entry is read with Pct2Dbl and passed on without
 * dividing by the price, and SaveData writes it back to RestockPct.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
    public class SQDColRGAPctDisplay : SQDColRGARestock
    {
        #region  Method to customize this class
        /// <summary>
        /// Properties are set before InitializeComponent so the override can copy them onto the
        /// column.
        /// </summary>
        public SQDColRGAPctDisplay()
            : base()
        {
            //put for the data column needed to be populated
            DataGridViewTextBoxColumn column = new DataGridViewTextBoxColumn();
            column.Name = "columnRGAPctDisplay";
            column.Width = 110;
            cDataField = new DataGridViewColumn[] { column };

            //put properties
            ReadOnly = false;
            Visible = true;
            AllowNull = false;

            //leave it to null if no input window needed
            InputWindow = null;

            //put the name of the column
            Name = GeneralUIResources.Strings.PercentAdjustment;

            //put the load level of the column
            Level = SelectedQuoteLevel.LineItem;

            InitializeComponent();
        }

        #endregion

        #region Method to process the selected quote data

        /// <summary>
        /// Load passes the stored RestockPct with the original price and ignores this cell's text.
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

        /// <summary>
        /// Saves whatever Pct2Dbl returns for the cell, with none of the fallback to oPrevious that
        /// ValidData applies.
        /// </summary>
        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            //put the code to save the data to the LineItem class
            oSelLI.RestockPct = Pct2Dbl(r.Cells[DataFieldColumn.Name].Value);
        }

        /// <summary>
        /// Always returns true. A ticked row uses the Pct2Dbl value of the entry. When the entry is
        /// empty or Pct2Dbl throws, it uses oPrevious instead, or 0 when oPrevious is empty, then
        /// calls UpdateData. An unticked row goes to ClearData.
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
                        dPercentRestock = Pct2Dbl(r.Cells[DataFieldColumn.Name].Value);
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

                // The value is handed on as read, with no division by the original price as the
                // dollar adjustment column does.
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
