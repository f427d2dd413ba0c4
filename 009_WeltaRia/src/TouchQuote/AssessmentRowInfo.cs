/*
 * Groups the objects for one grid row: line item, cell buttons, selection checkbox, row
 * definition, display data and message control.
 */
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.LineItemControl;
using System.Windows.Controls;

namespace WeltaRia.TouchQuote
{
	internal class AssessmentRowInfo
	{
		public clsLineItemMaster LIM;
		public GridCellButton[] ColumnControls;
		public GridCheckBox SelectedCheckbox;
		public RowDefinition DataRow;
		public LineItemDisplayData LIDD;
		public ucMessageWithButton StartupLineControl;
	}
}
