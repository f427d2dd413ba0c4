/*
 * Adds two boolean dependency properties, IsHighlighted and IsFirst, to a text block so that
 * styles and triggers can change its look; both default to false because no metadata is
 * registered.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Effects;

namespace WeltaRia.TouchQuote
{
	internal class GridTextBlock : TextBlock
	{
		public static DependencyProperty IsHighlightedProperty = DependencyProperty.Register("IsHighlighted", typeof(bool), typeof(GridTextBlock));
		public static DependencyProperty IsFirstProperty = DependencyProperty.Register("IsFirst", typeof(bool), typeof(GridTextBlock));
		
		public bool IsHighlighted
		{
			get { return (bool)GetValue(IsHighlightedProperty);}
			set { SetValue(IsHighlightedProperty, value);}
		}

		public bool IsFirst
		{
			get { return (bool)GetValue(IsFirstProperty);}
			set { SetValue(IsFirstProperty, value);}
		}
	}
}
