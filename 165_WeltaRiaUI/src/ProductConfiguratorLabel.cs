/*
 * Adds a bindable InTouchMode flag to a WPF label; registered without metadata, it defaults to
 * false and nothing here reacts to it.
 */
using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.UI
{
	/// <summary>
	/// Summary description for ProductConfiguratorLabel.
	/// </summary>
	public class ProductConfiguratorLabel : Label
	{
		public static readonly DependencyProperty InTouchModeProperty =
			DependencyProperty.Register("InTouchMode", typeof(bool), typeof(ProductConfiguratorLabel));

		public bool InTouchMode
		{
			get
			{
				return (bool)GetValue(InTouchModeProperty);
			}
			set
			{
				SetValue(InTouchModeProperty, value);
			}
		}

	}
}
