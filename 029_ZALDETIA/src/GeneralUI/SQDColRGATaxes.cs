/*
 * Defines a read-only line-item column that shows one combined tax rate for the whole quote.
 * LoadData looks up the client tax code of the unselected quote and sums its state, city, county
 * and other rates. It writes the same percentage into every row, where SQDColRGAAfterTax and
 * SQDColRGARestock read it back.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
	public class SQDColRGATaxes : SelectedQuoteData
	{
		private DataGridViewTextBoxColumn		column;

		private clsApplicationObject			m_oAppObject	= null;

		private double							m_dTax			= 0;

		public SQDColRGATaxes(clsApplicationObject oAppObject)
		{
			column					= new DataGridViewTextBoxColumn();
			column.Name				= "columnRGATaxes";
			column.Width			= 75;

			cDataField				= new DataGridViewColumn[] { column };

			ReadOnly				= true;
			Visible					= true;

			AllowNull				= false;

			InputWindow				= null;

			Name					= GeneralUIResources.Strings.Tax;

			Level					= SelectedQuoteLevel.LineItem;

			this.m_oAppObject		= oAppObject;

			this.InitializeComponent();
		}

		public override void LoadData(DataGridView oDGV, clsQuotation oUnselQuote, clsQuotation oSelQuote)
		{
			ClientTaxCode oTaxJur	= m_oAppObject.DataAccess.GetClientTaxCode(oUnselQuote.ClientTaxCodeID);

			if (oTaxJur == null)
			{
				// When no tax code is found, every row shows a zero rate.
				m_dTax = 0;
			}
			else
			{
				// The rates are whole percents, so 6 + 1 + 0.5 + 0 = 7.5 becomes 0.075.
				m_dTax =	Convert.ToDouble(oTaxJur.StateRate		+
											oTaxJur.CityRate		+
											oTaxJur.CountyRate		+
											oTaxJur.OtherRate
											) / 100;
			}

			foreach (DataGridViewRow r in oDGV.Rows)
			{
				r.Cells[DataFieldColumn.Name].Value	= m_dTax.ToString("P");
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
