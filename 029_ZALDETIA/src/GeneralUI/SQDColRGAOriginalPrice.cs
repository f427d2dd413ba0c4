using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Read-only column with the line's original unit price, taken from dealer or customer price
    /// depending on UseCustomerPrice.
    /// </summary>
    public class SQDColRGAOriginalPrice : SelectedQuoteData
    {
        DataGridViewTextBoxColumn column;
        // New lines whose customer price a save of this window has grossed up already.
        List<Guid> grossedUpLines = new List<Guid>();

        public SQDColRGAOriginalPrice()
            : this(false)
        {
        }

        public SQDColRGAOriginalPrice(bool useCustomerPrice)
            : base()
        {
            #region
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnRGAPrice";
            column.Width = 75;
            #endregion

            #region
            cDataField = new DataGridViewColumn[] { column };
            ReadOnly = true;
            Visible = true;
            AllowNull = false;
            InputWindow = null;
            Name = GeneralUIResources.Strings.OriginalPrice;
            #endregion

            this.UseCustomerPrice = useCustomerPrice;
            Level = SelectedQuoteLevel.LineItem;

            InitializeComponent();
        }

        public bool UseCustomerPrice { get; private set; }

        #region Method to process the selected quote data

        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            if (this.UseCustomerPrice)
            {
                Guid sourceLI = oSelLI.SourceLineItem;

                // A line with no source item is new. Its customer price is net of restocking, so
                // the original is rebuilt as CustomerPrice / (1 - RestockPct). Example: $85 at
                // 0.15 gives $100. It is shown negated.
                if (oSelLI.SourceLineItem == Guid.Empty)
                {
                    //the line item is newly created, calculate the price
                    double listPrice = oSelLI.ListPrice;

                    // A restock of 100% or more would divide by zero or flip the sign, so list
                    // price is used instead.
                    if ((1.0 - oSelLI.RestockPct) > 0)
                    {
                        listPrice = oSelLI.CustomerPrice / (1.0 - oSelLI.RestockPct);
                    }

                    r.Cells[DataFieldColumn.Name].Value = (listPrice * -1.0).ToString("C");
                }
                else
                {
                    //the line item must be direct line item
                    r.Cells[DataFieldColumn.Name].Value = oUnselLI.CustomerPrice.ToString("C");
                }
            }
            else
            {
                Guid sourceLI = oSelLI.SourceLineItem;

                if (oSelLI.SourceLineItem == Guid.Empty)
                {
                    //the line item is newly created
                    r.Cells[DataFieldColumn.Name].Value = (oSelLI.OriginalDealerPrice * -1.0).ToString("C");
                }
                else
                {
                    //the line item must be direct line item
                    r.Cells[DataFieldColumn.Name].Value = oUnselLI.DealerPrice.ToString("C");
                }
            }
        }

        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            //put the code to save the data to the LineItem class
            if (this.UseCustomerPrice)
            {
                Guid sourceLI = oSelLI.SourceLineItem;

                // Only new lines are changed. CustomerPrice is grossed up by the same rule as the
                // display, once per line for this window: a later save of the same window finds the
                // price grossed up already.
                if (oSelLI.SourceLineItem == Guid.Empty && !grossedUpLines.Contains(oSelLI.LineItemID))
                {
                    grossedUpLines.Add(oSelLI.LineItemID);
                    //the line item is newly created, calculate the price
                    if ((1.0 - oSelLI.RestockPct) > 0)
                    {
                        oSelLI.CustomerPrice = oSelLI.CustomerPrice / (1.0 - oSelLI.RestockPct);
                    }
                    else
                    {
                        oSelLI.CustomerPrice = oSelLI.ListPrice;
                    }
                }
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
