/*
 * Declares the read-only line-item grid column named columnRGANetPrice, and its LoadData blanks
 * the cell in each row. SQDColRGARestock.UpdateData fills it with the negated, restock-adjusted
 * price, ClearData empties it again, and the extended net price step reads it back.
 */
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
	public class SQDColRGANetPrice : SelectedQuoteData
	{
		private DataGridViewTextBoxColumn		column;

		public SQDColRGANetPrice()
		{
			column					= new DataGridViewTextBoxColumn();
			column.Name				= "columnRGANetPrice";
			column.Width			= 75;

			cDataField				= new DataGridViewColumn[] { column };

			ReadOnly				= true;
			Visible					= true;

			AllowNull				= false;

			InputWindow				= null;

			Name					= GeneralUIResources.Strings.NetPrice;

			Level					= SelectedQuoteLevel.LineItem;

			this.InitializeComponent();
		}

		public override void LoadData( DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI )
		{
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
