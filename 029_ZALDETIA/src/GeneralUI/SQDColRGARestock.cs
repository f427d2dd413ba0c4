/*
 * Provides helpers for restock-related columns that write derived values into other RGA cells of a
 * grid row, looked up by column name. UpdateData works from a price and a restock fraction through
 * five cells in turn: percentage, offset, net price, extended net price and after-tax. Each step
 * reads the cell the previous step wrote, so the order matters. ClearData blanks the first three
 * of those cells.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
	public class SQDColRGARestock : SelectedQuoteData
	{
		protected void UpdateData( DataGridViewRow r, double dPrice, double dValue)
		{
			try
			{
				if (!double.IsNaN(dValue))
				{
					r.Cells["columnRGAPctDisplay"].Value		= dValue.ToString("P");
				}
			}
			catch { }

			try
			{
				if (!double.IsNaN(dValue))
				{
					r.Cells["columnRGAOffsetDisplay"].Value		= Convert.ToDouble(dPrice * dValue).ToString("C");
				}
			}
			catch { }

			try
			{
				if (!double.IsNaN(dValue))
				{
					// The signs of both inputs are ignored. For example, price 200 and fraction
					// 0.15 give -200 * 0.85 = -170.
					r.Cells["columnRGANetPrice"].Value			= Convert.ToDouble(-Math.Abs(dPrice) * (1 - Math.Abs(dValue))).ToString("C");
				}
			}
			catch { }

			try
			{
				if (!double.IsNaN(dValue))
				{
					// Each step has its own try. A failure here, such as an unparsable quantity,
					// leaves this cell as it was while the later steps still run.
					r.Cells["columnRGAExtendedNetPrice"].Value	= Convert.ToDouble(Cur2Dbl(r.Cells["columnRGANetPrice"].Value) * float.Parse(r.Cells["columnSelectedQuantity"].Value.ToString())).ToString("C");
				}
			}
			catch { }

			try
			{
				if (r.Cells["columnRGATaxes"].Value != null && !double.IsNaN(dValue))
				{
					r.Cells["columnRGAAfterTax"].Value = Convert.ToDouble(-Math.Abs(Cur2Dbl(r.Cells["columnRGAExtendedNetPrice"].Value)) * (1 + Pct2Dbl(r.Cells["columnRGATaxes"].Value))).ToString("C");
				}
			}
			catch { }
		}

		protected void ClearData(DataGridViewRow r)
		{
			try
			{
				r.Cells["columnRGAPctDisplay"].Value			= "";
			}
			catch {}

			try
			{
				r.Cells["columnRGAOffsetDisplay"].Value			= "";
			}
			catch {}

			try
			{
				r.Cells["columnRGANetPrice"].Value				= "";
			}
			catch {}
		}
	}
}
