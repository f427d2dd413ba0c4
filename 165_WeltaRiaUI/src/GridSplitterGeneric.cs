/*
 * Extends the WPF grid splitter with four bindable dependency properties that this class only
 * stores and never reads itself, so any visible effect comes from styles, templates or code that
 * bind to them.
 */
using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.UI
{
	/// <summary>
	/// Summary description for GridSplitterGeneric.
	/// </summary>
	public class GridSplitterGeneric : GridSplitter
	{
		/// <summary>
		/// Registered without metadata, so each property defaults to its type's default:
		/// Orientation.Horizontal, false, 0 and null.
		/// </summary>
		public static readonly DependencyProperty OrientationProperty =
			DependencyProperty.Register("Orientation", typeof(Orientation), typeof(GridSplitterGeneric));
 
		/// <summary>
		/// The wrapper only forwards to GetValue and SetValue, because XAML and bindings set the
		/// value directly and would skip any logic added here.
		/// </summary>
		public Orientation Orientation
		{
			get { return (Orientation)GetValue(OrientationProperty);  }
			set { SetValue(OrientationProperty, value); }
		}

		public static readonly DependencyProperty DisplayDivitProperty =
			DependencyProperty.Register("DisplayDivit", typeof(bool), typeof(GridSplitterGeneric));
 
		public bool DisplayDivit
		{
			get { return (bool)GetValue(DisplayDivitProperty);  }
			set { SetValue(DisplayDivitProperty, value); }
		}

		public static readonly DependencyProperty SplitterWidthProperty =
			DependencyProperty.Register("SplitterWidth", typeof(int), typeof(GridSplitterGeneric));
 
		public int SplitterWidth
		{
			get { return (int)GetValue(SplitterWidthProperty);  }
			set { SetValue(SplitterWidthProperty, value); }
		}

		public static readonly DependencyProperty BulletStyleProperty =
			DependencyProperty.Register("BulletStyle", typeof(Style), typeof(GridSplitterGeneric));
 
		public Style BulletStyle
		{
			get { return (Style)GetValue(BulletStyleProperty);  }
			set { SetValue(BulletStyleProperty, value); }
		}
	}
}
