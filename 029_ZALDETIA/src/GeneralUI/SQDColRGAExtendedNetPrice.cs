/*
 * Declares the read-only line-item grid column named columnRGAExtendedNetPrice. Its own LoadData
 * only blanks the cell in each row. The value shown comes from SQDColRGARestock.UpdateData, which
 * writes this cell by name.
 */
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
	public class SQDColRGAExtendedNetPrice : SelectedQuoteData
	{
		private DataGridViewTextBoxColumn		column;

		public SQDColRGAExtendedNetPrice()
		{
			column					= new DataGridViewTextBoxColumn();
			column.Name				= "columnRGAExtendedNetPrice";
			column.Width			= 75;

			cDataField				= new DataGridViewColumn[] { column };

			ReadOnly				= true;
			Visible					= true;

			AllowNull				= false;

			InputWindow				= null;

			Name					= GeneralUIResources.Strings.ExtendedNetPrice;

			Level					= SelectedQuoteLevel.LineItem;

			this.InitializeComponent();
		}

		public override void LoadData( DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI )
		{
			// An empty cell makes SQDColRGAAfterTax fall back to the extended price cell.
			r.Cells[DataFieldColumn.Name].Value	= "";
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
