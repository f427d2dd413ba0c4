/*
 * Defines a read-only line-item grid column that shows the credited total after tax for each row.
 * LoadData walks every row and takes the amount from the RGA extended net price cell, or from the
 * extended price cell if that one is empty. It then applies the rate in the taxes cell. All of
 * these cells belong to other column objects, so they must already hold values for a total to
 * appear here.
 */
using System;

using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
	public class SQDColRGAAfterTax : SelectedQuoteData
	{
		private DataGridViewTextBoxColumn		column;

		public SQDColRGAAfterTax()
		{
			column					= new DataGridViewTextBoxColumn();
			column.Name				= "columnRGAAfterTax";
			column.Width			= 75;

			cDataField				= new DataGridViewColumn[] { column };

			ReadOnly				= true;
			Visible					= true;

			AllowNull				= false;

			InputWindow				= null;

			Name					= GeneralUIResources.Strings.TotalCredited;

			Level					= SelectedQuoteLevel.LineItem;

			this.InitializeComponent();
		}

		public override void LoadData( DataGridView oDGV, clsQuotation oUnselQuote, clsQuotation oSelQuote )
		{
			foreach (DataGridViewRow r in oDGV.Rows)
			{
				try
				{
					// If neither source cell has text, this row's cell is left untouched.
					if (r.Cells["columnRGAExtendedNetPrice"].Value != null && r.Cells["columnRGAExtendedNetPrice"].Value.ToString().Length > 0)
					{
						// The amount is always made negative before tax is added. For example, a
						// net of 100 or -100 with the taxes cell read as 0.08 gives -100 * 1.08 =
						// -108, shown in currency format.
						r.Cells[DataFieldColumn.Name].Value = Convert.ToDouble(-Math.Abs(Cur2Dbl(r.Cells["columnRGAExtendedNetPrice"].Value)) * (1 + Pct2Dbl(r.Cells["columnRGATaxes"].Value))).ToString("C");
					}
					else if (r.Cells["columnRGAExtendedPrice"].Value != null && r.Cells["columnRGAExtendedPrice"].Value.ToString().Length > 0)
					{
						r.Cells[DataFieldColumn.Name].Value = Convert.ToDouble(-Math.Abs(Cur2Dbl(r.Cells["columnRGAExtendedPrice"].Value)) * (1 + Pct2Dbl(r.Cells["columnRGATaxes"].Value))).ToString("C");
					}
				}
				catch
				{
					// Any exception while reading or converting the cells blanks this row's total,
					// and the loop moves on to the next row.
					r.Cells[DataFieldColumn.Name].Value	= "";
				}
			}
		}

		public override void InitializeComponent()
		{
			base.InitializeComponent();

			DataFieldColumn.ReadOnly			= ReadOnly;
			DataFieldColumn.Visible				= Visible;
			DataFieldColumn.HeaderText			= Name;
		}
	}
}
