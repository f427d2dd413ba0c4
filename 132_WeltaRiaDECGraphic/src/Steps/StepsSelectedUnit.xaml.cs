using System;
using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic.Steps
{
	#region StepsSelectedUnit
	/// <summary>
	/// Interaction logic for StepsSelectedUnit.xaml
	/// </summary>
	public partial class StepsSelectedUnit : UserControl
	{
		public RoutedEventHandler Remove { get; set; }

		public Guid ID { get; set; }

		public StepsSelectedUnit(Guid ID)
		{
			InitializeComponent();
			this.ID = ID;
		}

		/// <summary>
		/// Sets the display text of the selected unit
		/// </summary>
		/// <param name="DisplayName">The name of the unit</param>
		/// <param name="Tooltip">The fractions string</param>
		public void SetDisplayText(string DisplayName, string Tooltip)
		{
			this.tbName.Text = DisplayName;
			this.tbName.ToolTip = Tooltip;
		}

		private void btnRemove_Click(object sender, RoutedEventArgs e)
		{
			// Throws if no Remove handler has been assigned.
			Remove(this, e);
		}

		private void tbName_ToolTipOpening(object sender, ToolTipEventArgs e)
		{
			// The custom tooltip handling runs only when the tooltip equals the displayed text;
			// ToolTip must be set first, or this throws.
			if (string.Equals(tbName.Text, tbName.ToolTip.ToString()))
			{
				ZALDETIA.CommonLibrary.UIHelper.TextBlock_ToolTipOpening(tbName, e);
			}
		}
	}
	#endregion // StepsSelectedUnit
}
