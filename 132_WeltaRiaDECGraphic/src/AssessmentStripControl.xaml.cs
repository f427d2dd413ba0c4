/*
 * Compact strip that shows assessment answer tiles in one row, with expander buttons to minimise,
 * restore or open the expanded form. The smaller and larger buttons set the IsMinimized dependency
 * property. Each change of its value raises MinimizeChanged through OnPropertyChanged. LoadData
 * stores the line item context, and the largest button passes it with the stored styles to a modal
 * AssessmentExpandedForm. Two converters are defined here: one chains two converters, and one
 * negates a bool.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Media;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.DECGraphic
{
    using Window = System.Windows.Window;
	/// <summary>
	/// Interaction logic for AssessmentStripControl.xaml
	/// </summary>
	public partial class AssessmentStripControl : System.Windows.Controls.UserControl
	{
		/// <summary>
		/// Registered without metadata, so the header brushes default to null and IsMinimized
		/// defaults to false.
		/// </summary>
		public static readonly DependencyProperty HeaderBackgroundProperty =
		DependencyProperty.Register("HeaderBackground", typeof(Brush), typeof(AssessmentStripControl));
		public static readonly DependencyProperty HeaderForegroundProperty =
		DependencyProperty.Register("HeaderForeground", typeof(Brush), typeof(AssessmentStripControl));
		public static readonly DependencyProperty IsMinimizedProperty =
		DependencyProperty.Register("IsMinimized", typeof(bool), typeof(AssessmentStripControl));

		ResourceDictionary m_oStyles;

		public AssessmentStripControl()
		{
			this.InitializeComponent();
			expanderButtons.ClickLarger += expanderButtons_ClickLarger;
			expanderButtons.ClickSmaller += expanderButtons_ClickSmaller;
			expanderButtons.ClickLargest += expanderButtons_ClickLargest;
		}

		/// <summary>
		/// Stores the dictionary for tiles made later by LoadData and restyles the strip's parts
		/// and any tiles already present.
		/// </summary>
		internal void SetStyles(ResourceDictionary Styles)
		{
			this.m_oStyles = Styles;
			Style = UIHelper.GetStyle(StyleTarget.UserControl, "AssessmentStrip", Styles);
			borderHeader.Style = UIHelper.GetStyle(StyleTarget.Border, "AssessmentStripHeader", Styles);
			textHeader.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "AssessmentStripHeader", Styles);
			expanderButtons.Style = UIHelper.GetStyle(StyleTarget.UserControl, "AssessmentStripExpanderButtons", Styles);
			borderBody.Style = UIHelper.GetStyle(StyleTarget.Border, "AssessmentStripBody", Styles);
			foreach (AssessmentTileControl oControl in gridPanelAssessmentContent.Children)
				oControl.SetStyles(Styles);
		}

		/// <summary>
		/// Collapses every view in gridViewWrapper and shows the one held in the menu item's Tag,
		/// which must be a UIElement.
		/// </summary>
		private void ContentMenuItem_Click(object sender, RoutedEventArgs e)
		{
			foreach (UIElement oChildren in gridViewWrapper.Children)
				oChildren.Visibility = Visibility.Collapsed;
			((UIElement)((MenuItem)sender).Tag).Visibility = Visibility.Visible;
		}

		internal List<AssessmentTileViewModel> TileData { get; set; }

		public bool HasBeenLoaded
		{
			get
			{
				return TileData != null;
			}
		}
		clsLineItemMaster LIM { get; set; }
		clsLineItem LI { get; set; }
		CombinedProductSelectionAndDECConfiguration Configuration { get; set; }
		Window ParentWindow { get; set; }
		/// <summary>
		/// Tiles are styled with the dictionary from SetStyles. Before SetStyles they get null,
		/// until a later SetStyles restyles them.
		/// </summary>
		public void LoadData(List<AssessmentTileViewModel> tileData, clsLineItemMaster LIM, clsLineItem LI, CombinedProductSelectionAndDECConfiguration Configuration, Window ParentWindow)
		{
			TileData = tileData;
			this.LIM = LIM;
			this.LI = LI;
			this.Configuration = Configuration;
			this.ParentWindow = ParentWindow;
			gridPanelAssessmentContent.Children.Clear();
			gridPanelAssessmentContent.ColumnDefinitions.Clear();
			if (tileData != null)
				foreach (AssessmentTileViewModel VM in tileData)
				{
					gridPanelAssessmentContent.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1, GridUnitType.Star) });
					AssessmentTileControl oTileControl = new AssessmentTileControl(VM);
					oTileControl.SetStyles(m_oStyles);
					oTileControl.Width = Double.NaN;
					oTileControl.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch;
					Grid.SetColumn(oTileControl, gridPanelAssessmentContent.ColumnDefinitions.Count - 1);
					gridPanelAssessmentContent.Children.Add(oTileControl);
				}
			gridPanelAssessmentContent.Visibility = Visibility.Visible;
		}

		/// <summary>
		/// Collapses the image button on each tile whose answer text doesn't fit its height. It has
		/// an effect only after layout, because unarranged text blocks count as not trimmed.
		/// </summary>
		public void HideImagesIfNeeded()
		{
			foreach (object oChild in gridPanelAssessmentContent.Children)
				if (oChild is AssessmentTileControl)
				{
					AssessmentTileControl oControl = (AssessmentTileControl)oChild;
					if (CalculateIsTextTrimmedForHeight(oControl.textAnswer))
						oControl.btnAnswerImage.Visibility = System.Windows.Visibility.Collapsed;
				}
		}

		/// <summary>
		/// FormattedText with no MaxTextWidth doesn't wrap, so only explicit line breaks add
		/// height. For example, a measured 48 against an actual 32 returns true.
		/// </summary>
		private static bool CalculateIsTextTrimmedForHeight(TextBlock textBlock)
		{
			if (!textBlock.IsArrangeValid)
				return false;

			FormattedText formattedText = new FormattedText(
				textBlock.Text,
				System.Threading.Thread.CurrentThread.CurrentCulture,
				textBlock.FlowDirection,
				new Typeface(textBlock.FontFamily, textBlock.FontStyle, textBlock.FontWeight, textBlock.FontStretch),
				textBlock.FontSize,
				textBlock.Foreground);

			return formattedText.Height > textBlock.ActualHeight;
		}

		/// <summary>
		/// MaximizeClick is raised before the form opens, and ShowDialog then blocks. The form gets
		/// whatever LoadData stored.
		/// </summary>
		private void expanderButtons_ClickLargest(object sender, EventArgs e)
		{
			if (MaximizeClick != null)
				MaximizeClick(this, new EventArgs());
			AssessmentExpandedForm oForm = new AssessmentExpandedForm(ParentWindow, TileData, m_oStyles, LIM, LI, Configuration);
			oForm.ShowDialog();
		}

		private void expanderButtons_ClickSmaller(object sender, EventArgs e)
		{
			IsMinimized = true;
		}

		private void expanderButtons_ClickLarger(object sender, EventArgs e)
		{
			IsMinimized = false;
		}

		public event EventHandler MaximizeClick;

		/// <summary>
		/// The dependency property system calls this only when a value actually changes, so setting
		/// IsMinimized to true twice raises MinimizeChanged once.
		/// </summary>
		protected override void OnPropertyChanged(DependencyPropertyChangedEventArgs e)
		{
			base.OnPropertyChanged(e);
			if (e.Property == IsMinimizedProperty && MinimizeChanged != null)
				MinimizeChanged(this, new EventArgs());
		}

		public event EventHandler MinimizeChanged;

		public Brush HeaderBackground
		{
			get
			{
				return (Brush)GetValue(HeaderBackgroundProperty);
			}
			set
			{
				SetValue(HeaderBackgroundProperty, value);
			}
		}

		public Brush HeaderForeground
		{
			get
			{
				return (Brush)GetValue(HeaderForegroundProperty);
			}
			set
			{
				SetValue(HeaderForegroundProperty, value);
			}
		}

		public bool IsMinimized
		{
			get
			{
				return (bool)GetValue(IsMinimizedProperty);
			}
			set
			{
				SetValue(IsMinimizedProperty, value);
			}
		}
	}
	/// <summary>
	/// Convert runs Step1 then Step2, and ConvertBack undoes them in reverse order. Both steps get
	/// the same target type, parameter and culture.
	/// </summary>
	class DualConvertor : System.Windows.Data.IValueConverter
	{
		public System.Windows.Data.IValueConverter Step1 { get; set; }
		public System.Windows.Data.IValueConverter Step2 { get; set; }

		public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			return Step2.Convert(Step1.Convert(value, targetType, parameter, culture), targetType, parameter, culture);
		}

		public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			return Step1.ConvertBack(Step2.ConvertBack(value, targetType, parameter, culture), targetType, parameter, culture);
		}
	}
	/// <summary>
	/// Negates a bool in both directions. Any other value, including null, throws.
	/// </summary>
	class BooleanNotConvertor : System.Windows.Data.IValueConverter
	{
		public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			if (value is bool)
				return !((bool)value);
			else
				throw new InvalidOperationException("This convertor cannot be used for the specified value's type.");
		}

		public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			if (value is bool)
				return !((bool)value);
			else
				throw new InvalidOperationException("This convertor cannot be used for the specified value's type.");
		}
	}
}
