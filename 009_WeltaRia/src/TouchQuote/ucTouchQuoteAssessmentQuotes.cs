using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using WeltaRia.ProgrammingPoints;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media.Animation;
using System.Windows.Shapes;

namespace WeltaRia.TouchQuote
{
    using Window = System.Windows.Window;
    using Point = System.Windows.Point;
	internal partial class ucTouchQuoteAssessmentQuotes : UserControl, ITouchQuoteForWindowsViewControl
	{
		// The styles
		private ResourceDictionary m_oStyles;

		// The quote tile context menu
		private QuoteTileContextMenu m_oQuoteTileContextMenu;

		// The current quote tile that has the quote tile context menu open
		private TouchQuoteQuoteTileButton m_oCurrentMenuQuoteTile;

		#region ITouchQuoteForWindowsViewControl Members

		public event EventHandler<TouchQuoteQuoteTileButton.QuoteTileEventArgs> ActionSelected;

		public clsQuotation Project { get; private set; }
		private clsApplicationObject AppObj { get; set; }
		private AProgrammingPoints ProgrammingPoints { get; set; }
		/// <summary>
		/// This view is always non-modal.
		/// </summary>
		public bool IsModal { get { return false; } }
		public bool IsDisplaying { get; set; }
		internal ITouchQuoteForWindowHost HostForm { get; set; }

		#endregion ITouchQuoteForWindowsViewControl Members

		public ucTouchQuoteAssessmentQuotes()
		{
			InitializeComponent();

			// Get a reference to the quote tile context menu
			m_oQuoteTileContextMenu = (QuoteTileContextMenu)Resources["ctxmnuQuoteTile"];

			// Add panel to scroll viewer
			this.grdMain.Children.Remove(panelQuotes);
			scrollViewerQuotes.SetScrollViewerContent(panelQuotes);
		}

		#region Initialization

		/// <summary>
		/// This should run after the constructor has loaded the context menu resource. Tiles added
		/// later get their styles from AddQuoteToUI.
		/// </summary>
		internal void SetStyles(ResourceDictionary Styles, bool InTouchMode)
		{
			// Save a reference to the styles
			m_oStyles = Styles;

			// Set the styles for the quote list
			this.Style = UIHelper.GetStyle(StyleTarget.ucTouchQuoteForWindowsOSQuoteReference,
				"QuoteList", m_oStyles);

			// Set the styles for the background pattern
			brdBackgroundPattern.Style = UIHelper.GetStyle(StyleTarget.BackgroundPattern,
				"BackgroundPattern", m_oStyles);

			// Set the style for the background image
			imgBackground.Style = UIHelper.GetStyle(StyleTarget.BackgroundImage,
				"QuoteListBackground", m_oStyles);

			// Set the styles for the scroll viewer
			scrollViewerQuotes.Initialize(UIHelper.GetStyle(StyleTarget.ucTouchQuoteForWindowsOSQuoteReference,
				"TouchScrollViewerQuoteList", m_oStyles), InTouchMode);
			m_oQuoteTileContextMenu.Style = UIHelper.GetStyle(StyleTarget.TouchQuoteForWindowsOSQuoteTileContextMenu, "QuoteTile", Styles);

			// Set the style for the quote list panel
			panelQuotes.Style = UIHelper.GetStyle(StyleTarget.ucQuoteList, "QuoteList", Styles);

			// Set the styles for the quote tiles
			foreach (TouchQuoteQuoteTileButton button in panelQuotes.Children)
				button.SetStyles(Styles);
		}

		internal void RemoveQuote(Guid QuoteID)
		{
			foreach (TouchQuoteQuoteTileButton c in panelQuotes.Children)
				if ((c.DataContext as TouchQuoteQuoteTileViewModel).Relationship.ChildID == QuoteID)
				{
					// Returning right after the removal stops the loop from moving on over a
					// collection that has just changed. Only the first tile with a matching
					// ChildID is removed.
					panelQuotes.Children.Remove(c);
					return;
				}
		}

		#endregion Initialization

		#region Initialize From Project

		internal void Initialize(clsQuotation ProjectToOpen, clsApplicationObject AppObj, AProgrammingPoints ProgrammingPoints,
			List<clsQuotation> ProjectQuotes, bool IsNewProject)
		{
			// Save the project
			Project = ProjectToOpen;

			// Save references to the app object and tab programming points
			this.AppObj = AppObj;
			this.ProgrammingPoints = ProgrammingPoints;

			// Clear the panel of quotes
			panelQuotes.Children.Clear();

			// A null project leaves the panel empty.
			if (Project != null)
			{
				foreach (QuoteRelationShip r in Project.ChildQuotes)
				{
					clsQuotation oQuote = null;

					// Try to find the quote
					foreach (clsQuotation q in ProjectQuotes)
						if (r.ChildID == q.QuotationID)
						{
							oQuote = q;
							break;
						}

					// A relationship whose quote is not in ProjectQuotes gets no tile. The
					// relationship's name is not updated either.
					if (oQuote != null)
					{
						// Set the child quote name in the relationship
						r.ChildQuoteName = oQuote.QuotationName;

						// In a new project, every tile starts as a starter quote.
						AddQuoteToUI(r, oQuote, IsNewProject);
					}
				}
			}
		}

		internal void AddQuoteToUI(QuoteRelationShip ParentChildRelationship, clsQuotation Quote, bool IsStarterQuote)
		{
			// Create the quote button
			var QuoteButton = new TouchQuoteQuoteTileButton();

			// Give the button the proper template
			QuoteButton.Template = (ControlTemplate)Resources["ctQuoteTile"];

			// Set the margin to account for the space between the quotes
			QuoteButton.Margin = new Thickness(this.DistanceBetweenQuotes, this.DistanceBetweenQuotes, 0, 0);

			// Set the width
			Binding b = new Binding("QuoteWidth") { Source = this, Mode = BindingMode.OneWay };
			// The tile width is bound rather than copied, so existing tiles resize whenever
			// QuoteWidth is recalculated.
			BindingOperations.SetBinding(QuoteButton, FrameworkElement.WidthProperty, b);

			// Set the styles
			QuoteButton.SetStyles(m_oStyles);

			// Use the click event on the button to show the menu for the quote tile
			QuoteButton.Click += QuoteTileButton_Click;

			// Set the view model
			QuoteButton.DataContext = new TouchQuoteQuoteTileViewModel(Quote, ParentChildRelationship, AppObj, ProgrammingPoints, IsStarterQuote);

			// Add the quote to the list of quotes
			panelQuotes.Children.Add(QuoteButton);
		}

		private void QuoteTileButton_Click(object sender, RoutedEventArgs e)
		{
			var sourceButton = (TouchQuoteQuoteTileButton)sender;
			// Tapping the tile body shows the quote details, unless the tile is a starter quote.
			QuoteTileQuoteActions oAction = (((TouchQuoteQuoteTileViewModel)sourceButton.DataContext).IsStarterQuote) ? QuoteTileQuoteActions.StarterQuote : QuoteTileQuoteActions.ShowQuoteDetails;
			RaiseActionSelected(sourceButton, oAction);
		}

		private void QuoteTileMenu_Click(object sender, RoutedEventArgs e)
		{
			var action = (QuoteTileQuoteActions)((FrameworkElement)sender).Tag;
			// This depends on the tile saved when the menu was opened, so a menu item always acts
			// on the tile whose menu is showing.
			RaiseActionSelected(m_oCurrentMenuQuoteTile, action);
		}

		#endregion Initialize From Project

		#region Raising Events

		private void RaiseActionSelected(TouchQuoteQuoteTileButton SourceButton, QuoteTileQuoteActions action)
		{
			if (action == QuoteTileQuoteActions.OpenMenu)
			{
				// Save the current quote tile
				m_oCurrentMenuQuoteTile = SourceButton;

				// Get the coordinates of where the quote tile menu button is on the quote tile
				Button quoteTileMenuButton = (Button)SourceButton.Template.FindName("buttonMenu", SourceButton);
				Point oPoint = quoteTileMenuButton.TranslatePoint(new Point(0, 0), SourceButton);
				// The menu hangs from the bottom center of the menu button. The center X is
				// relative to the tile, and the bottom Y is added to the tile's position in the
				// host window.
				double dCenterX = (oPoint.X + (quoteTileMenuButton.ActualWidth / 2));
				double dCenterY = (oPoint.Y + quoteTileMenuButton.ActualHeight);

				// Calculate the height and width of the menu by measuring it first
				// before it is displayed
				m_oQuoteTileContextMenu.Measure(new Size(Double.MaxValue, Double.MaxValue));
				double dWidth = m_oQuoteTileContextMenu.DesiredSize.Width;
				double dHeight = m_oQuoteTileContextMenu.DesiredSize.Height;

				// Check to see if the quote tile context menu's rowOffset doesn't have an absolute height.
				// If it doesn't, then add in the offset
				if (!((RowDefinition)m_oQuoteTileContextMenu.Template.FindName("rowOffset", m_oQuoteTileContextMenu)).Height.IsAbsolute)
					dHeight += m_oQuoteTileContextMenu.QuoteTileContextMenuOffset;

				// Create the shape of the context menu
				Polygon QuoteTileContextMenuPolygon = (Polygon)m_oQuoteTileContextMenu.Template.FindName("poly", m_oQuoteTileContextMenu);
				// The points are rebuilt each time the menu opens, because the tip has to follow
				// the menu button of the tile that opened it.
				QuoteTileContextMenuPolygon.Points.Clear();
				QuoteTileContextMenuPolygon.Points.Add(new Point(0, m_oQuoteTileContextMenu.QuoteTileContextMenuOffset));
				QuoteTileContextMenuPolygon.Points.Add(new Point(0, dHeight));
				QuoteTileContextMenuPolygon.Points.Add(new Point(dWidth, dHeight));
				QuoteTileContextMenuPolygon.Points.Add(new Point(dWidth, m_oQuoteTileContextMenu.QuoteTileContextMenuOffset));
				// The arrow tip is at (dCenterX, 0), under the middle of the menu button. Its left
				// side rises from (dCenterX * 2, offset) along the offset line. For example, a
				// menu button at X = 180 with width 40 gives a center of 200, so the edge runs
				// from (400, offset) to the tip at (200, 0).
				QuoteTileContextMenuPolygon.Points.Add(new Point(dCenterX * 2, m_oQuoteTileContextMenu.QuoteTileContextMenuOffset));
				QuoteTileContextMenuPolygon.Points.Add(new Point(dCenterX, 0));
				QuoteTileContextMenuPolygon.Points.Add(new Point(0, m_oQuoteTileContextMenu.QuoteTileContextMenuOffset));

				// Add up the offset of the context menu with the offset of the control
				m_oQuoteTileContextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Absolute;
				// The tile position is taken relative to the host window, so HostForm must be the
				// window that contains this control.
				Point pointToWindow = SourceButton.TranslatePoint(new System.Windows.Point(0, 0), HostForm as Window);
				m_oQuoteTileContextMenu.VerticalOffset = pointToWindow.Y + dCenterY;
				m_oQuoteTileContextMenu.HorizontalOffset = pointToWindow.X;

				// Open the context menu
				m_oQuoteTileContextMenu.IsOpen = true;
			}
			else
			{
				// Pass the event up to the host
				TouchQuoteQuoteTileViewModel oVM = SourceButton.DataContext as TouchQuoteQuoteTileViewModel;
				// Every action except OpenMenu goes to the host. ActionSelected is raised
				// directly, so the host must subscribe before any tile can be clicked.
				ActionSelected(this, new TouchQuoteQuoteTileButton.QuoteTileEventArgs(action, oVM));
			}
		}

		#endregion Raising Events

		#region Quote Management

		internal void UpdateQuoteReference(clsQuotation quote)
		{
			// Go through all of the quote tiles and check whether or not we need to update
			// the quote's reference on the quote tile
			foreach (TouchQuoteQuoteTileButton qlB in panelQuotes.Children)
			{
				TouchQuoteQuoteTileViewModel vm = (TouchQuoteQuoteTileViewModel)qlB.DataContext;

				// A null quote updates every tile, keeps each one's Quote and clears its
				// starter flag.
				if (quote == null || vm.Relationship.ChildID == quote.QuotationID)
				{
					// Update the reference
					if (quote != null)
						vm.Quote = quote;

					// The quote is no longer a starter quote
					vm.IsStarterQuote = false;

					// Refresh the quote
					vm.RefreshFromQuote();
				}
			}
		}

		internal void RefreshQuote(QuoteRelationShip quote)
		{
			// Loop through the quotes and refresh anything using the quote passed in
			foreach (TouchQuoteQuoteTileButton qlB in panelQuotes.Children)
			{
				TouchQuoteQuoteTileViewModel vm = (TouchQuoteQuoteTileViewModel)qlB.DataContext;

				// A null relationship refreshes every tile.
				if (quote == null || vm.Relationship.ChildID == quote.ChildID)
					vm.RefreshFromQuote();
			}
		}

		internal IEnumerable<clsQuotation> GetAllLoadedQuotes()
		{
			// Both enumerations are lazy and read panelQuotes.Children directly. Adding or
			// removing tiles while iterating will break the loop.
			foreach (TouchQuoteQuoteTileViewModel oVM in GetAllLoadedQuoteModels())
				yield return oVM.Quote;
		}

		internal IEnumerable<TouchQuoteQuoteTileViewModel> GetAllLoadedQuoteModels()
		{
			foreach (TouchQuoteQuoteTileButton qlB in panelQuotes.Children)
				yield return (TouchQuoteQuoteTileViewModel)qlB.DataContext;
		}

		internal clsQuotation GetQuoteByID(Guid QuoteID)
		{
			clsQuotation oQuote = null;
			foreach (clsQuotation q in GetAllLoadedQuotes())
			{
				if (q.QuotationID == QuoteID)
				{
					oQuote = q;
					break;
				}
			}

			// This returns null when no loaded tile holds a quote with that ID.
			return oQuote;
		}

		#endregion Quote Management

		#region Dependency Properties

		public static DependencyProperty NumberOfQuotesPerLineProperty = DependencyProperty.Register("NumberOfQuotesPerLine", typeof(int), typeof(ucTouchQuoteAssessmentQuotes));
		public int NumberOfQuotesPerLine
		{
			get { return (int)this.GetValue(NumberOfQuotesPerLineProperty); }
			set { this.SetValue(NumberOfQuotesPerLineProperty, value); }
		}

		public static DependencyProperty DistanceBetweenQuotesProperty = DependencyProperty.Register("DistanceBetweenQuotes", typeof(double), typeof(ucTouchQuoteAssessmentQuotes));
		public double DistanceBetweenQuotes
		{
			get { return (double)this.GetValue(DistanceBetweenQuotesProperty); }
			set { this.SetValue(DistanceBetweenQuotesProperty, value); }
		}

		public static DependencyProperty QuoteWidthProperty = DependencyProperty.Register("QuoteWidth", typeof(double), typeof(ucTouchQuoteAssessmentQuotes));
		public double QuoteWidth
		{
			get { return (double)this.GetValue(QuoteWidthProperty); }
			set { this.SetValue(QuoteWidthProperty, value); }
		}

		#endregion Dependency Properties

		private void UserControl_SizeChanged(object sender, SizeChangedEventArgs e)
		{
			// Calculate the quote width
			// First remove the width of the vertical scroll bar.
			// Then remove all Distance-Between-Quote's widths plus the distance
			// to the left of the first quote.
			double w = ActualWidth - scrollViewerQuotes.PotentialVerticalScrollBarWidth - ((this.NumberOfQuotesPerLine + 1) * this.DistanceBetweenQuotes);

			// Divide the result by the number of quotes per line.  Floor the result
			this.QuoteWidth = Math.Floor(w / this.NumberOfQuotesPerLine);
		}

		#region Sub-Class Data Model Handling

		public bool UsingStarterQuote
		{
			get
			{
				// The control counts as using a starter quote only when there is exactly one tile
				// and that tile is flagged as a starter.
				return ((panelQuotes.Children.Count == 1) &&
					((TouchQuoteQuoteTileViewModel)((TouchQuoteQuoteTileButton)panelQuotes.Children[0]).DataContext).IsStarterQuote);
			}
		}

		public TouchQuoteQuoteTileViewModel GetSingleQuoteViewModel()
		{
			// This returns null for zero tiles or for more than one tile.
			if (panelQuotes.Children.Count != 1)
				return null;

			return (TouchQuoteQuoteTileViewModel)((TouchQuoteQuoteTileButton)panelQuotes.Children[0]).DataContext;
		}

		#endregion Sub-Class Data Model Handling

		#region Menus

		private void RaiseQuoteTileButtonAction(object Source, QuoteTileQuoteActions Action, RoutedEventArgs e)
		{
			// Get the quote tile button
			var button = GeneralUI.TouchQuoteWPFShared.FindVisualParent<TouchQuoteQuoteTileButton>(Source);
			if (button != null)
			{
				// A starter quote always gets the StarterQuote action, so its menu never opens and
				// Submit is never raised for it.
				QuoteTileQuoteActions oAction = ((TouchQuoteQuoteTileViewModel)button.DataContext).IsStarterQuote ? QuoteTileQuoteActions.StarterQuote : Action;
				RaiseActionSelected(button, oAction);
				// Marking the event handled stops the inner button's Click from bubbling up to the
				// tile's own Click handler. Without it, one press would raise two actions.
				e.Handled = true;
			}
		}

		private void buttonMenu_Click(object sender, RoutedEventArgs e)
		{
			RaiseQuoteTileButtonAction(sender, QuoteTileQuoteActions.OpenMenu, e);
		}

		private void buttonSubmit_Click(object sender, RoutedEventArgs e)
		{
			RaiseQuoteTileButtonAction(sender, QuoteTileQuoteActions.Submit, e);
		}

		#endregion Menus
	}

	internal class QuoteTileContextMenu : ContextMenu
	{
		/// <summary>
		/// This is the height of the arrow band above the menu body. The outline and the vertical
		/// sizing both use it.
		/// </summary>
		public static DependencyProperty QuoteTileContextMenuOffsetProperty = DependencyProperty.Register("QuoteTileContextMenuOffset", typeof(double), typeof(QuoteTileContextMenu));
		public double QuoteTileContextMenuOffset
		{
			get { return (double)this.GetValue(QuoteTileContextMenuOffsetProperty); }
			set { this.SetValue(QuoteTileContextMenuOffsetProperty, value); }
		}

		// This is basically the same as a style in the UI.
		// I need this so, from here, I can set individual settings of the style at once.
		public static DependencyProperty QuoteTileContextMenuMenuStyleProperty = DependencyProperty.Register("QuoteTileContextMenuMenuStyle", typeof(Style), typeof(QuoteTileContextMenu));
		public Style QuoteTileContextMenuMenuStyle
		{
			get { return (Style)this.GetValue(QuoteTileContextMenuMenuStyleProperty); }
			set { this.SetValue(QuoteTileContextMenuMenuStyleProperty, value); }
		}
	}
}
