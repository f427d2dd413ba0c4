/*
 * Shows a quote's assessment lines as a two-part WPF grid: a fixed header grid (assessmentGrid)
 * and a scrolling data grid (assessmentGridData). Columns are added to both grids in lockstep, and
 * each data column's width is bound to its header cell's ActualWidth. InitializeForQuote builds
 * one product-type button per usable product, then RegenerateGrid assigns the quote's lines to
 * those buttons, picks the current product and rebuilds the rows through AddAssessmentLine and
 * AddOrUpdateLine. Each data RowDefinition's Tag holds an AssessmentRowInfo linking the row to its
 * line, cell buttons and checkbox, and a star-sized filler row is kept last. One set of option
 * controls is shown either under the header (acting on checked lines) or in an inserted row under
 * one line. The option handlers edit the quote and then refresh rows, the price total and the
 * header checkbox state.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Shapes;
using System.Xml;
using LineItemControl = DorroTo.LineItemControl;
using Task = System.Threading.Tasks.Task;
using GeneralUIResources = ZALDETIA.GeneralUI.GeneralUIResources;
using UpdatePKBusinessLogic = ZALDETIA.UpdatePKBusinessLogic;

namespace WeltaRia.TouchQuote
{
    using Window = System.Windows.Window;
    using Rectangle = System.Windows.Shapes.Rectangle;
    using Point = System.Windows.Point;
	/// <summary>
	/// Interaction logic for ucTouchQuoteAssessmentGrid.xaml
	/// </summary>
	internal partial class ucTouchQuoteAssessmentGrid : UserControl, ITouchQuoteForWindowsViewControl
	{
		// programmatic UI constants: modify with great care to sync up with the XAML
		private const int GRID_ZINDEX_BACKGROUND = -1;
		private const int GRID_ZINDEX_MASKS = 1;

		/// <summary>
		/// Product columns start after the three fixed columns: checkbox (0), line number (1) and
		/// price (2). GetNumberOfLogicalColumns adds this offset to the product's column count to
		/// size each row's cell array, and GetMismatchColumns returns zero-based product indexes
		/// that callers shift by this offset.
		/// </summary>
		private const int COL_INDEX_FIRST_PRODUCT_DATA = 3;
		private const int COL_INDEX_CHECKBOX = 0;
		private const int COL_INDEX_LINENUMBER = 1;
		private const int COL_INDEX_PRICE = 2;

		// names of the static header columns
		private const string CHECKBOX_HEADER_COLUMN_NAME = "Checkbox";
		/// <summary>
		/// These names become the suffix of each column's Name, as "col" plus the name in the
		/// header grid and "colData" plus the name in the data grid. The price name also marks the
		/// header text that binds to PriceHeaderText, and the line-number name doubles as a
		/// TextBlock style key in SetColumnData.
		/// </summary>
		private const string LINENUMBER_HEADER_COLUMN_NAME = "LineNumber";
		private const string PRICE_HEADER_COLUMN_NAME = "Price";

		internal DockPanel dpBottomRightButtons;
		internal Button btnBottomCancel;

		/// <summary>
		/// The product whose columns the grid currently shows. m_oProductInfo is indexed by it, so
		/// it must be a product that has a button. It is set in RegenerateGrid on the first build
		/// and whenever a product-type button is clicked.
		/// </summary>
		public AssessmentTQProduct CurrentProduct;

		/// <summary>
		/// Tint used whenever a single-colour icon is built, in SetStyles, AddOptionRow and
		/// SetOptionButtonStyles. The icons are stored in fields once built, so icons created
		/// before a later change keep the earlier colour.
		/// </summary>
		public static DependencyProperty OptionsRowIconColorProperty =
			DependencyProperty.Register("OptionsRowIconColor", typeof(System.Windows.Media.Color), typeof(ucTouchQuoteAssessmentGrid));
		public System.Windows.Media.Color OptionsRowIconColor
		{
			get { return (System.Windows.Media.Color)GetValue(OptionsRowIconColorProperty); }
			set { SetValue(OptionsRowIconColorProperty, value); }
		}

		/// <summary>
		/// The checkbox column width is the measured width of the text "1000" in the control's
		/// font, multiplied by this value, in pixels. For example, if "1000" measures 28 px and the
		/// multiplier is 1.5, the column is 42 px wide.
		/// </summary>
		public static DependencyProperty CheckboxColumnYardstickMultiplierProperty =
			DependencyProperty.Register("CheckboxColumnYardstickMultiplier", typeof(double), typeof(ucTouchQuoteAssessmentGrid));
		public double CheckboxColumnYardstickMultiplier
		{
			get { return (double)GetValue(CheckboxColumnYardstickMultiplierProperty); }
			set { SetValue(CheckboxColumnYardstickMultiplierProperty, value); }
		}

		/// <summary>
		/// The line-number column is sized the same way as the checkbox column: the measured width
		/// of "1000" times this multiplier, in pixels.
		/// </summary>
		public static DependencyProperty LineNumberColumnYardstickMultiplierProperty =
			DependencyProperty.Register("LineNumberColumnYardstickMultiplier", typeof(double), typeof(ucTouchQuoteAssessmentGrid));
		public double LineNumberColumnYardstickMultiplier
		{
			get { return (double)GetValue(LineNumberColumnYardstickMultiplierProperty); }
			set { SetValue(LineNumberColumnYardstickMultiplierProperty, value); }
		}

		/// <summary>
		/// Scales the measured width of a sample currency string in GetPriceColumnWidth. A value of
		/// zero collapses the price column just as hiding the price does.
		/// </summary>
		public static DependencyProperty PriceColumnYardstickMultiplierProperty =
			DependencyProperty.Register("PriceColumnYardstickMultiplier", typeof(double), typeof(ucTouchQuoteAssessmentGrid));
		public double PriceColumnYardstickMultiplier
		{
			get { return (double)GetValue(PriceColumnYardstickMultiplierProperty); }
			set { SetValue(PriceColumnYardstickMultiplierProperty, value); }
		}

		/// <summary>
		/// When greater than zero, assessmentGrid_LayoutUpdated sets LineHeight so that this many
		/// lines fill the data row plus the product-type row. At zero or below, LineHeight is left
		/// as it is.
		/// </summary>
		public static DependencyProperty NumberOfVisibleLinesProperty =
			DependencyProperty.Register("NumberOfVisibleLines", typeof(int), typeof(ucTouchQuoteAssessmentGrid));
		public int NumberOfVisibleLines
		{
			get { return (int)GetValue(NumberOfVisibleLinesProperty); }
			set { SetValue(NumberOfVisibleLinesProperty, value); }
		}

		/// <summary>
		/// Every line row created in AddOrUpdateLine binds its Height one-way to this property
		/// through the cnvDoubleToGridLength converter, so setting it resizes all line rows at
		/// once.
		/// </summary>
		public static DependencyProperty LineHeightProperty =
			DependencyProperty.Register("LineHeight", typeof(double), typeof(ucTouchQuoteAssessmentGrid));
		public double LineHeight
		{
			get { return (double)GetValue(LineHeightProperty); }
			set { SetValue(LineHeightProperty, value); }
		}

		/// <summary>
		/// The price header cell's text is bound to this property. UpdatePriceTotal writes the
		/// running total, the TBD string or the default header text into it.
		/// </summary>
		public static DependencyProperty PriceHeaderTextProperty =
			DependencyProperty.Register("PriceHeaderText", typeof(string), typeof(ucTouchQuoteAssessmentGrid));
		public string PriceHeaderText
		{
			get { return (string)GetValue(PriceHeaderTextProperty); }
			set { SetValue(PriceHeaderTextProperty, value); }
		}

		/// <summary>
		/// Gates the layout sizing in assessmentGrid_LayoutUpdated and the click-outside handling
		/// in ProcessPreviewMouseDown, so neither runs while the control is not shown.
		/// </summary>
		public bool IsDisplaying { get; set; }
		public bool IsModal { get { return false; } }
		
		/// <summary>
		/// Raised when a product data cell is clicked. It passes the clicked column, the line, its
		/// row, any other checked lines that may be edited together, and false for the mulling
		/// flag. OnInitiateEditMullAssessment uses the same signature and is raised with true by
		/// the mull option.
		/// </summary>
		internal event InitiateEditAssessmentHandler OnInitiateEditAssessment;
		internal delegate void InitiateEditAssessmentHandler(AssessmentTQColumn oTQColumn, clsLineItemMaster oExistingLine,
			System.Windows.Controls.RowDefinition oExistingRow, List<clsLineItemMaster> AdditionalCheckedLines, bool mullingWorkflow);
		internal event InitiateEditAssessmentHandler OnInitiateEditMullAssessment;
		/// <summary>
		/// Raised by the Configure option with this control as the sender and the options row's
		/// line as the argument.
		/// </summary>
		internal event EventHandler<clsLineItemMaster> OnInitiateEditConfiguration;

		/// <summary>
		/// Set when a configured line is written back through UpdateGridAfterConfigureLine. It is
		/// cleared when the user switches product or when that line is removed from the grid.
		/// </summary>
		internal clsLineItemMaster MostRecentlyEditedLine { get; set; }

		internal ITouchQuoteForWindowHost HostForm { get; set; }

		internal ProgrammingPoints.AProgrammingPoints ProgrammingPoints { get; set; }

		internal List<AssessmentTQGridConfiguration> AssessmentTQGridConfiguration { get; private set; }
		private bool InTouchMode { get; set; }

		/// <summary>
		/// Null while no options row is open. Otherwise it is either rowGridHeaderOptions (header
		/// mode, Tag null, acting on checked lines) or m_oOptionsRowForLine (Tag is the
		/// AssessmentRowInfo of the line whose options are open).
		/// </summary>
		private RowDefinition m_oCurrentOptionsLine;
		/// <summary>
		/// One reusable RowDefinition that is inserted into the data grid right below a line when
		/// that line's options open. Its Tag is that line's info, which is how RenumberRowIndices
		/// tells it apart and why GetLineRows skips it.
		/// </summary>
		private RowDefinition m_oOptionsRowForLine { get; set; }
		/// <summary>
		/// Comes from the quote's submission state in InitializeForQuote. IsReadOnly combines it
		/// with the host's own flag, and option visibility and edits check the combined value.
		/// </summary>
		private bool GridIsReadOnly { get; set; }
		internal bool IsReadOnly => HostForm.IsReadOnly || this.GridIsReadOnly;
		/// <summary>
		/// Counts the quote's lines that belong to a product. Lines whose brand has no grid
		/// configuration are ignored. A line resolving to a product with a positive StepSetID
		/// counts only if the NomenclatureBackendName matches. A line resolving to any other
		/// product counts for every product asked about. For example, with two lines on step-set
		/// product X and one on a product with StepSetID 0, asking for X gives 3 and asking for Y
		/// gives 1. A null quote gives 0.
		/// </summary>
		private int LineCountForProduct(clsQuotation quote, AssessmentTQProduct product)
		{
			int iCount = 0;
			if (quote != null)
			{
				foreach (clsLineItemMaster oNextLIM in quote.LineItemMasters)
				{
					AssessmentTQGridConfiguration config = this.AssessmentTQGridConfiguration.Find(x => x.BrandId == oNextLIM.TouchQuote.AssessmentBrandID);
					if (config != null)
					{
						AssessmentTQProduct oProduct;
						XmlDocument oDoc;
						bool bRet;

						BusinessLogic.DetermineProductTypeForLine(config, oNextLIM, out oProduct, out oDoc, out bRet);
						if (oProduct != null)
						{
							if (oProduct.StepSetID > 0)
							{
								if (oProduct.NomenclatureBackendName == product.NomenclatureBackendName)
									iCount++;
							}
							else
								iCount++;
						}
					}
				}
			}
			return iCount;
		}

		/// <summary>
		/// The steps run in a fixed order. Product buttons and m_oProductInfo are rebuilt first,
		/// because RegenerateGrid(true) assigns lines to those buttons and looks them up by
		/// product. A product gets a button if it is enabled or if the quote already has lines for
		/// it, so lines of a disabled product remain reachable. IsFirst is set only on the very
		/// first button across all configurations.
		/// </summary>
		internal void InitializeForQuote(clsQuotation quote, List<AssessmentTQGridConfiguration> AssessmentTQGridConfiguration, bool bQuoteIsDirty,
		bool HidePriceInGrid)
    {
        this.AssessmentTQGridConfiguration = AssessmentTQGridConfiguration;
        spProductTypes.Children.Clear();
        m_oProductInfo.Clear();
        int iFirst = 0;
        foreach (var oConfig in AssessmentTQGridConfiguration)
        {
            foreach (AssessmentTQProduct oProduct in oConfig.Products)
            {
                if ((oProduct.Enabled == true) || (LineCountForProduct(quote, oProduct) > 0))
                {
                    ProductTypeButton oNewButton = new ProductTypeButton(oProduct, m_oStyles);
                    oNewButton.Template = (ControlTemplate)this.Resources["ctProductButton"];
                    oNewButton.IsFirst = (iFirst == 0);
                    oNewButton.Click += new RoutedEventHandler(btnProductType_Click);
                    spProductTypes.Children.Add(oNewButton);
                    m_oProductInfo[oProduct] = oNewButton;
                    iFirst++;
                }
            }
        }
        // The product strip is shown only when there are at least two product buttons to choose
        // between.
        brdProductTypes.Visibility = spProductTypes.Children.Count > 1 ? Visibility.Visible : Visibility.Collapsed;

        this.CurrentQuote = quote;
        this.QuoteIsDirty = bQuoteIsDirty;
        this.GridIsReadOnly = quote.ConsiderSubmittedForTouchQuote();

        // The price flag must be stored before RegenerateGrid, because InitializeGrid sizes the
        // price column through GetPriceColumnWidth, which reads HideCustomerPrice.
        ShowHideCustomerPrice(HidePriceInGrid);
        RegenerateGrid(true);
    }

		/// <summary>
		/// The options row is closed first, so no option controls remain tied to a row of the old
		/// product. Clicking the product that is already current does nothing more. Switching
		/// products moves the selection highlight between buttons and rebuilds the grid with
		/// FirstTime false, keeping the per-button line lists that are maintained incrementally.
		/// </summary>
		private void btnProductType_Click(object source, RoutedEventArgs args)
		{
			this.RemoveOptionRow();

			ProductTypeButton btnProd = (ProductTypeButton)source;
			AssessmentTQProduct oProduct = btnProd.Product;
			if (oProduct != this.CurrentProduct)
			{
				MostRecentlyEditedLine = null;

				m_oProductInfo[this.CurrentProduct].IsCurrentlySelected = false;
				btnProd.IsCurrentlySelected = true;
				btnProd.BringIntoView();
				this.CurrentProduct = oProduct;
				this.RegenerateGrid(false);
			}
		}

		// returns null if no product is selected
		public int? CurrentBrandId
		{
			get
			{
				if (this.CurrentProduct == null)
					return null;

				// Finds the configuration that holds CurrentProduct by reference equality and
				// returns its brand. The first matching configuration wins, and null is returned
				// if none holds it.
				foreach (var x in this.AssessmentTQGridConfiguration)
				{
					foreach (var y in x.Products)
					{
						if (y == this.CurrentProduct)
						{
							return x.BrandId;
						}
					}
				}

				return null;
			}
		}

		internal clsQuotation CurrentQuote { get; private set; }
		private ProgrammingPoints.LineItemControlSettings LineItemControlSettings { get; set; }
		private CommonLibrary.QuotePricingParams QuotePricingParams { get; set; }

		private bool HideCustomerPrice { get; set; }
		public bool QuoteIsDirty { get; internal set; }

		/// <summary>
		/// Maps each product to its strip button. Each button also keeps that product's lines
		/// (AddLine, ReplaceLine, RemoveLine, GetLines), which GetBuildableLines and the grid
		/// updates rely on. Indexer lookups assume the product has a button.
		/// </summary>
		internal Dictionary<AssessmentTQProduct, ProductTypeButton> m_oProductInfo = new Dictionary<AssessmentTQProduct, ProductTypeButton>();

		/// <summary>
		/// assessmentGridData is detached from assessmentGrid and handed to the scroll viewer, so
		/// data rows scroll under a fixed header. Each option button's Tag gets its
		/// OptionButtonType, which SetOptionButtonStyles turns into a style key and an icon. The
		/// option controls are taken out of grdLineView so AddOptionsRowControls can later parent
		/// them to the header or the data grid, since a WPF element has only one parent.
		/// </summary>
		public ucTouchQuoteAssessmentGrid(bool InTouchMode)
		{
			InitializeComponent();
			this.InTouchMode = InTouchMode;

			this.assessmentGrid.Children.Remove(this.assessmentGridData);
			scrollViewerData.SetScrollViewerContent(this.assessmentGridData);

			this.btnOptionArrow.Tag = OptionButtonType.Arrow;
			this.btnOptionQuantity.Tag = OptionButtonType.Quantity;
			this.btnOptionNotes.Tag = OptionButtonType.Notes;
			this.btnOptionCamera.Tag = OptionButtonType.Camera;
			this.btnOptionDrawing.Tag = OptionButtonType.Drawing;
			this.btnOptionLabor.Tag = OptionButtonType.Labor;
			this.btnOptionCopy.Tag = OptionButtonType.Copy;
			this.btnOptionMull.Tag = OptionButtonType.Mull;
			this.btnOptionRemoveMull.Tag = OptionButtonType.RemoveMull;
			this.btnOptionCancelOrUncancel.Tag = OptionButtonType.CancelOrUncancel;
			this.btnOptionDelete.Tag = OptionButtonType.Delete;
			this.btnOptionConfigure.Tag = OptionButtonType.Configure;
			this.btnOptionDown.Tag = OptionButtonType.Down;
			this.btnOptionUp.Tag = OptionButtonType.Up;

			this.m_oOptionsRowForLine = new RowDefinition();
			this.RemoveOptionsRowControls(this.grdLineView);
		}

		/// <summary>
		/// Each member's name also forms the style key "Option" plus that name in
		/// SetOptionButtonStyles.
		/// </summary>
		internal enum OptionButtonType { Arrow, Labor, Copy, CancelOrUncancel, Configure, Delete, Quantity, Notes, Drawing, Camera, Down, Up, Mull, RemoveMull }

		/// <summary>
		/// Rebuilds both grids for CurrentProduct, which must be set, as must m_oStyles.
		/// AddColumnHeader adds one column to each grid at the same index, so header column i and
		/// data column i always describe the same field. After the product columns, the data grid
		/// gets a star placeholder and the header gets a column as wide as the potential scrollbar.
		/// The filler row is then added as the only data row.
		/// </summary>
		private void InitializeGrid()
		{
			// clear out all columns and data
			this.assessmentGridData.Children.Clear();
			this.assessmentGridData.RowDefinitions.Clear();
			this.assessmentGridData.ColumnDefinitions.Clear();

			// Children are collected first and removed afterwards, because changing a
			// UIElementCollection while enumerating it throws. Everything is removed except the
			// scroll viewer and the backgrounds, which includes the old header cells and any
			// header-mode option controls.
			List<UIElement> li = new List<UIElement>();
			foreach (UIElement oChild in assessmentGrid.Children)
			{
				if (oChild != scrollViewerData &&
					oChild != rectHeaderBackground && oChild != rectDataGridBackground && oChild != imgDataGridBackground)
					li.Add(oChild);
			}
			foreach (UIElement oChild in li)
				this.assessmentGrid.Children.Remove(oChild);
			this.assessmentGrid.ColumnDefinitions.Clear();

			// The yardstick text is measured in the control's current font family and size, so the
			// fixed column widths scale with the font.
			var oSize = MeasureTextWidth("1000", (FontFamily)GetValue(FontFamilyProperty), 
				FontStyles.Normal, FontWeights.Regular, FontStretches.Normal, (double)GetValue(FontSizeProperty));
			// The order of these calls fixes the column indexes. AddColumnHeader uses the current
			// column count as the index, so the checkbox, line-number and price headers land at 0,
			// 1 and 2, matching the COL_INDEX constants.
			for (int i = 0; i < 3; i++)
			{
				switch (i)
				{
					case 0:
						AddColumnHeader(string.Empty, null, CHECKBOX_HEADER_COLUMN_NAME, new GridLength(oSize.Width * CheckboxColumnYardstickMultiplier,
							GridUnitType.Pixel));
						break;
					case 1:
						AddColumnHeader(string.Empty, null, LINENUMBER_HEADER_COLUMN_NAME, new GridLength(oSize.Width * LineNumberColumnYardstickMultiplier,
							GridUnitType.Pixel));
						break;
					case 2:
						AddColumnHeader(string.Empty, null, PRICE_HEADER_COLUMN_NAME, this.GetPriceColumnWidth());
						break;
				}
			}
			// Product columns are named "Section" plus their grid index, which starts at 3, and
			// share the remaining width equally. The AssessmentTQColumn is stored as the data
			// column's Tag so click handlers can read back which column was pressed.
			foreach (AssessmentTQColumn oColumn in this.CurrentProduct.Columns)
			{
				int iIndex = this.assessmentGrid.ColumnDefinitions.Count;
				string sColName = "Section" + iIndex;
				AddColumnHeader(oColumn.Header, oColumn, sColName, new GridLength(1, GridUnitType.Star));
			}
			//The column is required for the scrollviewer scrollbar to work properly with the Actions Popup
			var oCol = new ColumnDefinition();
			oCol.Name = "colDataScrollbarPlaceholder";
			oCol.Width = new GridLength(1, GridUnitType.Star);
			this.assessmentGridData.ColumnDefinitions.Add(oCol);

			//The column is required for the ScrollViewer's Scrollbar to be located before the bottom ActionPopups
			var oCol2 = new ColumnDefinition();
			oCol2.Name = "colScrollbarPlaceholder";
			oCol2.Width = new GridLength(this.scrollViewerData.PotentialVerticalScrollBarWidth, GridUnitType.Pixel);
			this.assessmentGrid.ColumnDefinitions.Add(oCol2);

			// The filler row takes any spare height below the lines and is kept as the last data
			// row, because new lines are inserted before it. Its Tag is an empty AssessmentRowInfo
			// with no line, so GetLineRows skips it and UpdatePriceTotal ignores it. A transparent
			// rectangle spanning every column sits behind the cells in it.
			this.RemainingDataRow = new RowDefinition();
			this.RemainingDataRow.Name = "rowRemainingData";
			this.RemainingDataRow.Height = new GridLength(1, GridUnitType.Star);
			this.RemainingDataRow.Tag = new AssessmentRowInfo();
			this.assessmentGridData.RowDefinitions.Add(this.RemainingDataRow);
			this.RemainingDataContent = new Rectangle();
			this.RemainingDataContent.Name = "rectRemainingDataContent";
			this.RemainingDataContent.Fill = System.Windows.Media.Brushes.Transparent;
			this.RemainingDataContent.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch;
			this.RemainingDataContent.VerticalAlignment = System.Windows.VerticalAlignment.Stretch;
			Grid.SetRow(this.RemainingDataContent, this.assessmentGridData.RowDefinitions.IndexOf(this.RemainingDataRow));
			Grid.SetColumnSpan(this.RemainingDataContent, this.assessmentGridData.ColumnDefinitions.Count);
			Panel.SetZIndex(RemainingDataContent, GRID_ZINDEX_BACKGROUND);
			this.assessmentGridData.Children.Add(this.RemainingDataContent);

			// The header column count includes the scrollbar placeholder, so the header
			// background, the scroll viewer and the data backgrounds span the full width,
			// scrollbar area included.
			var iGridColCount = this.assessmentGrid.ColumnDefinitions.Count;
			Grid.SetColumnSpan(this.rectHeaderBackground, iGridColCount);
			Grid.SetColumnSpan(this.scrollViewerData, iGridColCount);

			// set backgrounds and option row to span the width of the entire grid
			Grid.SetColumnSpan(this.rectDataGridBackground, iGridColCount);
			Grid.SetColumnSpan(this.imgDataGridBackground, iGridColCount);
			Grid.SetColumnSpan(this.rectOptionRow, iGridColCount);
			// In both grids the option arrow sits under the line-number column and the options
			// panel starts at the price column. A span of int.MaxValue is clamped by the Grid to
			// the columns that exist.
			Grid.SetColumn(this.btnOptionArrow, 1);
			Grid.SetColumn(this.spHeaderOptions, 2);
			Grid.SetColumnSpan(this.spHeaderOptions, int.MaxValue);
		}

		/// <summary>
		/// Set by SetStyles and used by nearly every control this class builds, so SetStyles has to
		/// run before InitializeForQuote.
		/// </summary>
		private ResourceDictionary m_oStyles;
		private RowDefinition RemainingDataRow;
		private Rectangle RemainingDataContent;
		private GridCheckBox m_oAllCheckBox;
		/// <summary>
		/// Guard shared by RecalculateAllCheckbox and SetLineCheckBoxesToMatchAll. Each does
		/// nothing while either is already running, so setting checkbox values from one cannot
		/// re-enter the other.
		/// </summary>
		private bool ProgrammaticallySettingUI;
		/// <summary>
		/// Filled by AddOptionRow for the line whose options are open, and handed to the notes
		/// dialog by the Notes option.
		/// </summary>
		private List<NoteRuntimeInformation> m_oAvailableNoteInformation;
		private WriteableBitmap m_oNotesImage;
		private WriteableBitmap m_oNoNotesImage;
		private WriteableBitmap m_oCancelImage;
		private WriteableBitmap m_oMullImage;
		private WriteableBitmap m_oMullPresentImage;
		private WriteableBitmap m_oThreeDotButton;
		private WriteableBitmap m_oSmallMull;
		private StackPanel m_oMainSelectorButtonPanel;
		private WriteableBitmap m_oThreeDotButtonBlack;
		/// <summary>
		/// Turns the combined IsChecked values of the header and line checkboxes into the tinted or
		/// black ellipsis image for the header. It is built in SetStyles from the two ellipsis
		/// icons.
		/// </summary>
		private LineSelectedImageConvertor m_SelectedImageConvertor;
		private WriteableBitmap m_oUncancelImage;
		private WriteableBitmap m_oUnbuiltImage;
		/// <summary>
		/// Set when an options row opens, either from one line or from the common state of all
		/// checked lines. It drives the cancel button's text and icon and whether its click cancels
		/// or reactivates.
		/// </summary>
		private CancelOrUncancelType m_eCurrentCancelType;

		/// <summary>
		/// Must run before the grid is built. It stores the style dictionary, styles the fixed
		/// parts, initialises the scroll viewer and builds the icons used by cells. The ellipsis
		/// icon is built twice: tinted for line rows and black for the header cell.
		/// </summary>
		internal void SetStyles(ResourceDictionary Styles)
		{
			this.m_oStyles = Styles;

			this.Style = UIHelper.GetStyle(StyleTarget.UserControl, "AssessmentLineGrid", Styles);
			this.rectHeaderBackground.Style = UIHelper.GetStyle(StyleTarget.Rectangle, "GridHeaderBackground", Styles);
			this.rowGridHeader.Style = UIHelper.GetStyle(StyleTarget.RowDefinition, "GridHeader", Styles);
			this.rowGridHeaderOptions.Style = UIHelper.GetStyle(StyleTarget.RowDefinition, "GridHeaderOptions", Styles);
			this.rectDataGridBackground.Style = UIHelper.GetStyle(StyleTarget.Rectangle, "GridDataBackground", Styles);
			this.imgDataGridBackground.Style = UIHelper.GetStyle(StyleTarget.Image, "GridDataBackground", Styles);

			this.assessmentGrid.Style = UIHelper.GetStyle(StyleTarget.Grid, "AssessmentLines", Styles);
			this.rectOptionRow.Style = UIHelper.GetStyle(StyleTarget.Rectangle, "OptionRowBackground", this.m_oStyles);
			this.m_oOptionsRowForLine.Style = UIHelper.GetStyle(StyleTarget.RowDefinition, "GridOptions", this.m_oStyles);

			this.brdProductTypes.Style = UIHelper.GetStyle(StyleTarget.Border, "AvailableProductTypes", Styles);

			// The scroller background is made exactly as wide as the potential vertical scrollbar,
			// matching the scrollbar placeholder column added in InitializeGrid.
			double dScrollViewerReplacementThickness = scrollViewerData.PotentialVerticalScrollBarWidth;
			this.scrollViewerData.ScrollerBackgroundWidth = dScrollViewerReplacementThickness;
			this.scrollViewerData.Initialize(UIHelper.GetStyle(StyleTarget.UserControl, "TouchScrollViewerReplacement", Styles), InTouchMode);

			// set background to render below everything
			Panel.SetZIndex(this.rectHeaderBackground, GRID_ZINDEX_BACKGROUND);

			var productIconAssemblyName = this.GetType().Assembly.GetName().Name;
			this.m_oUnbuiltImage = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon(
				"pack://application:,,,/" + productIconAssemblyName + ";Component/TouchQuoteForWindowsOS/resources/TouchQuoteConfiguration.png", this.OptionsRowIconColor);
			this.m_oThreeDotButton = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon(
				"pack://application:,,,/" + productIconAssemblyName + ";Component/TouchQuoteForWindowsOS/resources/TouchQuoteEllipse.png", this.OptionsRowIconColor);
            this.m_oSmallMull = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon(
                "pack://application:,,,/" + productIconAssemblyName + ";Component/TouchQuoteForWindowsOS/resources/TouchQuoteSmallMullUnitIcon.png", this.OptionsRowIconColor);
            this.m_oThreeDotButtonBlack = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon(
				"pack://application:,,,/" + productIconAssemblyName + ";Component/TouchQuoteForWindowsOS/resources/TouchQuoteEllipse.png", System.Windows.Media.Colors.Black);
			this.m_SelectedImageConvertor = new LineSelectedImageConvertor(this.m_oThreeDotButton, this.m_oThreeDotButtonBlack);
		}

		/// <summary>
		/// Stores the flag and, once the header columns exist (more than two, so index 2 is the
		/// price column), resizes the price header column. The data grid's price column follows on
		/// its own, because its width is bound to the header cell's ActualWidth. Before the first
		/// build, only the flag is stored.
		/// </summary>
		internal void ShowHideCustomerPrice (bool hide)
		{
			HideCustomerPrice = hide;

        if(assessmentGrid.ColumnDefinitions.Count > 2)
            assessmentGrid.ColumnDefinitions[2].Width = GetPriceColumnWidth();
		}

		/// <summary>
		/// On the first build, each button's line list is cleared and refilled from the quote. Each
		/// line goes to the button of the product its configuration resolves to, and lines of
		/// unconfigured brands are skipped. Every build then reloads pricing parameters and line
		/// settings, rebuilds the columns, adds rows for the current product's lines, and refreshes
		/// the total, the host's floating buttons and the header image binding.
		/// </summary>
		private void RegenerateGrid(bool FirstTime)
		{
			if (FirstTime)
			{
				// clear out existing lines
				foreach (ProductTypeButton oButton in this.spProductTypes.Children)
				{
					oButton.ClearLines();
				}

				// assign each line of the quote to the button of its product type
				foreach (clsLineItemMaster oLIM in this.CurrentQuote.LineItemMasters)
				{
					AssessmentTQProduct oProduct;
					AssessmentTQGridConfiguration config = this.AssessmentTQGridConfiguration.Find(x => x.BrandId == oLIM.TouchQuote.AssessmentBrandID);
					if (config == null)
					{
						continue;
					}

					XmlDocument oDoc;
					bool HasAssessment;
					BusinessLogic.DetermineProductTypeForLine(config, oLIM, out oProduct, out oDoc, out HasAssessment);

					if (oProduct != null)
					{
						m_oProductInfo[oProduct].AddLine(oLIM);
					}						
				}

				// The product with the most lines becomes current. The comparison is strict, so a
				// tie keeps the earlier button: with counts A 2, B 5, C 5, product B is chosen.
				// With no lines at all, the first product of the first configuration is kept.
				int iCountForCurrent = 0;
				this.CurrentProduct = this.AssessmentTQGridConfiguration[0].Products[0];

				// select the product type which has the most lines on this quote
				foreach (ProductTypeButton oButton in this.spProductTypes.Children)
				{
					int iCount = oButton.LineCount();

					if (iCount > iCountForCurrent)
					{
						iCountForCurrent = iCount;
						this.CurrentProduct = oButton.Product;
					}
				}
				ProductTypeButton oButtonForCurrent = this.m_oProductInfo[this.CurrentProduct];
				oButtonForCurrent.IsCurrentlySelected = true;
				oButtonForCurrent.BringIntoView();
			}
			// Pricing parameters must be loaded before CreateLineItemControlSettings and
			// CreateLineItemDisplayData, because both read them.
			this.QuotePricingParams = this.HostForm.AppObject.GetQuotePricingParams(this.CurrentQuote);

			// populate LineItemControlSettings etc
			this.LineItemControlSettings = CreateLineItemControlSettings();

			InitializeGrid();
			// DidUpdateLine is false here, so rows are drawn without adding the lines to the
			// button lists again, as those lists were filled above or kept from earlier. Lines of
			// other products are skipped inside AddAssessmentLine.
			foreach (clsLineItemMaster oLIM in this.CurrentQuote.LineItemMasters)
				AddAssessmentLine(oLIM, null, null, false);

			AddStarterLineIfAppropriate();
			UpdatePriceTotal();
			this.HostForm.UpdateFloatingButtons();

			// Runs last, because it needs the header checkbox and ellipsis panel created in
			// InitializeGrid and every row checkbox created above.
			RegenerateLineBindings();
		}

		/// <summary>
		/// Rebinds the header ellipsis image through a MultiBinding over the header checkbox and
		/// the checkbox of each row that has a Tag. A MultiBinding's members are fixed once it is
		/// set, so this must be called again whenever rows with checkboxes are added, or the new
		/// rows would not affect the image.
		/// </summary>
		private void RegenerateLineBindings()
		{
			// bind the header ellipsis image to the checked state of all checkboxes
			BindingOperations.ClearBinding(this.m_oMainSelectorButtonPanel.Children[0], Image.SourceProperty);
			MultiBinding oMainImageBinding = new MultiBinding();
			oMainImageBinding.Converter = this.m_SelectedImageConvertor;

			Binding oBinding = new Binding("IsChecked");
			oBinding.Source = this.m_oAllCheckBox;
			oBinding.Mode = BindingMode.OneWay;
			oMainImageBinding.Bindings.Add(oBinding);

			foreach (RowDefinition oRowDefinition in this.assessmentGridData.RowDefinitions)
			{
				if (oRowDefinition.Tag != null)
				{
					AssessmentRowInfo oRowInfo = (AssessmentRowInfo)oRowDefinition.Tag;
					oBinding = new Binding("IsChecked");
					oBinding.Source = oRowInfo.SelectedCheckbox;
					oBinding.Mode = BindingMode.OneWay;
					oMainImageBinding.Bindings.Add(oBinding);
				}
			}
			BindingOperations.SetBinding(this.m_oMainSelectorButtonPanel.Children[0], Image.SourceProperty, oMainImageBinding);
		}

		/// <summary>
		/// A count of one means only the filler row remains, with no lines and no options row. In
		/// that case a placeholder row with no line is added that invites the user to start the
		/// first line.
		/// </summary>
		private void AddStarterLineIfAppropriate()
		{
			if (this.assessmentGridData.RowDefinitions.Count == 1)
				AddOrUpdateLine(null, null, null);
		}

		/// <summary>
		/// Builds the line-control settings used only to derive display data for this grid.
		/// Comments, lead time, versions, children and SKU columns are hidden, editing is switched
		/// off, and only the customer price is shown. When there is no quote, the hide-price check
		/// is made with Guid.Empty.
		/// </summary>
		private ProgrammingPoints.LineItemControlSettings CreateLineItemControlSettings()
		{
			ProgrammingPoints.LineItemControlSettings liSettings = new ProgrammingPoints.LineItemControlSettings(HostForm.AppObject, this.CurrentQuote);
			liSettings.Context = LineItemControlSettings.LineItemControlContexts.AssessmentGridWPF;
			liSettings.ProgrammingPoints = this.ProgrammingPoints;
			liSettings.LeadTimeVisible = false;
			liSettings.CommentVisible = false;
			liSettings.CommentLocked = true;
			liSettings.DlrCustomPriceVisible = false;
			liSettings.CtrCustomPriceVisible = false;
			liSettings.EditDlrPrice = false;
			liSettings.EditCtrPrice = false;
			liSettings.EditCustomLIQuantity = false;
			liSettings.PKVersionVisible = false;
			liSettings.ColorUserEnteredParts = false;
			liSettings.ShowExtraIcons = false;
			liSettings.CommentHeaderName = liSettings.AppObject.AppConfig.CommentRoomFieldTitle;
			liSettings.MaxCommentLength = liSettings.AppObject.AppConfig.CommentRoomFieldLength;
			liSettings.HideManufacturerPricesOnLIControl = true;
			liSettings.ShowFirstLIOnly = liSettings.AppObject.AppConfig.ShowFirstLIOnlyOnLIControl;
			liSettings.LineItemAndLineItemMasterImages = null;
			liSettings.HideCustomerPricing = false;
			liSettings.ShowPromotionalCustomerPricing = false;
			liSettings.ShowRejectedColumn = false;
			liSettings.ShowRemakeIcon = false;
			liSettings.SpecialOrderBeforePricingSetDisplayTBD = liSettings.AppObject.AppConfig.SpecialOrderBeforePricingSetDisplayTBD;
			liSettings.OnlyDisplayCustomerPriceOnLIControl = true;
			liSettings.DisableHidePricingButtonOnLIControl = true;
			liSettings.UseCustomerListPriceCodes = this.QuotePricingParams.UseCustomerListPriceCodes;
			liSettings.AlwaysHideCustomerPriceForQuote =
				liSettings.AppObject.HideCustomerPrice(liSettings.Quote == null ? Guid.Empty : liSettings.Quote.ClientID, true);
			liSettings.ShowLineItemChildren = false;
			liSettings.UseWireFrameForImage = liSettings.AppObject.AppConfig.UseWireFrameForCartLineImages;
			liSettings.ShowSKUIdentifierColumn = false;
			return liSettings;
		}

		/// <summary>
		/// Uses the first line item with ChildLineNumber display when the line has exactly one
		/// item, or when ShowFirstLIOnly is set. Otherwise no single item is passed and the display
		/// is Normal; for example, a line with three items and ShowFirstLIOnly off gives a null
		/// item and Normal. Two-step pricing is applied when either the user or the pricing
		/// parameters call for it.
		/// </summary>
		private LineItemControl.LineItemDisplayData
			CreateLineItemDisplayData(clsLineItemMaster line)
		{
			// first check number of line items on this line
			clsLineItem oLIForLIM = null;
			LineItemDisplayType oDisplayType = LineItemDisplayType.Normal;
			if (line.LineItems.Count == 1 || LineItemControlSettings.ShowFirstLIOnly)
			{
				oLIForLIM = (clsLineItem)line.LineItems[0];
				oDisplayType = LineItemDisplayType.ChildLineNumber;
			}

			LineItemControl.LineItemControlSharedResources oLIC = new LineItemControl.LineItemControlSharedResources(this.LineItemControlSettings, null, null, null);

			return new LineItemControl.LineItemDisplayData(line, oLIForLIM, oDisplayType,
				this.QuotePricingParams.UseTwoStepPrice, this.QuotePricingParams.TwoStepUser || this.QuotePricingParams.TwoStep, null, oLIC, false);
		}

		/// <summary>
		/// True as soon as GetBuildableLines yields at least one line. The loop still runs to the
		/// end, so every line of the current product is checked.
		/// </summary>
		internal bool HasBuildableLines()
		{
			bool HasBuildableLines = false;
			foreach (var l in this.GetBuildableLines())
				HasBuildableLines = true;
			return HasBuildableLines;
		}

		/// <summary>
		/// Yields, lazily, the current product's lines from its button list that are buildable. It
		/// reads the button's list rather than the grid rows, so placeholder and option rows never
		/// appear.
		/// </summary>
		internal IEnumerable<clsLineItemMaster> GetBuildableLines()
		{
			foreach (clsLineItemMaster oLIM in this.m_oProductInfo[this.CurrentProduct].GetLines())
			{
				if (oLIM.IsBuildableByTouchQuote())
					yield return oLIM;
			}
		}

		/// <summary>
		/// Writes back a line after its configuration changed. If the first row is neither the
		/// filler nor a real line, it is the starter placeholder and is removed before the line is
		/// added, so the first real line replaces it. The line is remembered as most recently
		/// edited, redrawn or added, and the total and header binding are refreshed.
		/// </summary>
		internal void UpdateGridAfterConfigureLine(clsLineItemMaster afterLine)
		{
			RowDefinition oFirstRow = this.assessmentGridData.RowDefinitions[0];
			if (oFirstRow != this.RemainingDataRow)
			{
				// remove the starter line
				AssessmentRowInfo oInfo = (AssessmentRowInfo)oFirstRow.Tag;
				if (oInfo.LIM == null)
					RemoveLineFromUI(oInfo);
			}

			this.QuoteIsDirty = true;
			this.MostRecentlyEditedLine = afterLine;
			this.AddOrUpdateAssessmentLine(afterLine);
			this.UpdatePriceTotal();
			this.RegenerateLineBindings();
		}

		private void UpdatePriceTotal()
		{
			bool OnlyCheckedLines = this.m_oAllCheckBox.IsChecked.HasValue == false;
			var oLIDDs = new List<LineItemControl.LineItemDisplayData>();
			bool bPriceIncomplete = false;
			foreach (RowDefinition oRow in this.assessmentGridData.RowDefinitions)
			{
				AssessmentRowInfo oInfo = (AssessmentRowInfo)oRow.Tag;

				if (oInfo.LIDD != null)
				{
					if (OnlyCheckedLines)
					{
						if (oInfo.SelectedCheckbox.IsChecked.Value == false)
							continue;
					}

					if (BusinessLogic.DeterminePricingIncomplete(oInfo.LIM))
					{
						bPriceIncomplete = true;
						break;
					}

					if (oInfo.LIM.LineItems.Count != 0)
						oLIDDs.Add(oInfo.LIDD);
				}
			}

			var sPriceHeader = string.Empty;
			if (bPriceIncomplete)
				sPriceHeader = HostForm.AppObject.AppConfig.TbdPriceString;
			else
			{
				// No priced lines shows the default header text. If a total was attempted but came
				// back empty, the TBD text is shown instead.
				if (oLIDDs.Count == 0)
					sPriceHeader = CenterpointResources.Strings.TQ4WinOSPriceHeaderDefaultText;
				else
				{
					sPriceHeader = LineItemControl.LineItemDisplayData.CalculateTotalCustomerExtendedForMultipleLines(oLIDDs);

					// if no total could be calculated, show the TBD price
					if (String.IsNullOrEmpty(sPriceHeader))
						sPriceHeader = HostForm.AppObject.AppConfig.TbdPriceString;
				}
			}
			this.PriceHeaderText = sPriceHeader;
		}

		/// <summary>
		/// Finds the visible row whose line has the same LineItemMasterID and redraws it in place.
		/// If there is no such row, a new row is added. DidUpdateLine is true, so the button's line
		/// list is updated in either case.
		/// </summary>
		private void AddOrUpdateAssessmentLine(clsLineItemMaster line)
		{
			RowDefinition oExistingRow = null;
			foreach (RowDefinition oRow in this.GetLineRows(null))
			{
				AssessmentRowInfo oInfo = (AssessmentRowInfo)oRow.Tag;
				if (oInfo.LIM.LineItemMasterID == line.LineItemMasterID)
				{
					oExistingRow = oRow;
					break;
				}
			}
			this.AddAssessmentLine(line, oExistingRow, this.CurrentProduct, true);
		}
		/// <summary>
		/// Lines whose brand has no configuration are ignored. The product parameter is overwritten
		/// by the product that GenerateGridInformationForLine resolves. Only lines of the current
		/// product get a grid row, but the button lists are updated for any resolved product: an
		/// existing row's old line is replaced, and otherwise the line is added when DidUpdateLine
		/// is set. For example, a copy that creates a line of another product draws no row but
		/// joins that product's button.
		/// </summary>
		internal void AddAssessmentLine(clsLineItemMaster AssessmentLine, RowDefinition ExistingRowDefinition, AssessmentTQProduct oProduct, bool DidUpdateLine)
		{
			var config = this.AssessmentTQGridConfiguration.Find(x => x.BrandId == AssessmentLine.TouchQuote.AssessmentBrandID);
			if (config == null)
			{
				return;
			}
			
			var oDictionary = BusinessLogic.GenerateGridInformationForLine(config, AssessmentLine, out oProduct);

			if (oProduct != null)
			{
				clsLineItemMaster oExistingLine = ExistingRowDefinition != null ? ((AssessmentRowInfo)ExistingRowDefinition.Tag).LIM : null;
				if (this.CurrentProduct == oProduct)
				{
					AddOrUpdateLine(ExistingRowDefinition, AssessmentLine, BusinessLogic.GenerateColumnData(oDictionary, oProduct));
				}
				if (oExistingLine != null)
				{
					m_oProductInfo[oProduct].ReplaceLine(AssessmentLine, oExistingLine);
					return;
				}
				if (DidUpdateLine)
				{
					m_oProductInfo[oProduct].AddLine(AssessmentLine);
				}
			}
		}

		/// <summary>
		/// Counts the cells each row stores, the three fixed columns plus one per product column.
		/// For example, a product with 5 columns gives 8. The placeholder columns are not included.
		/// </summary>
		private int GetNumberOfLogicalColumns()
		{
			return this.CurrentProduct.Columns.Count + COL_INDEX_FIRST_PRODUCT_DATA;
		}
		/// <summary>
		/// A new row is inserted at Count - 1, directly above the filler row, and its height is
		/// bound to LineHeight. Its checkbox starts checked only when the header is definitely
		/// checked, and its visibility follows the header checkbox. An existing row keeps its index
		/// and info and only has its content rebuilt. A null line draws the starter placeholder:
		/// line number "1", an empty price and empty product cells.
		/// </summary>
		private void AddOrUpdateLine(RowDefinition ExistingRowDefinition, clsLineItemMaster AssessmentLine, List<List<string>> oColumnData)
		{
			int iIndex;
			AssessmentRowInfo RowInfo;
			if (ExistingRowDefinition == null)
			{
				// creating a new row
				iIndex = this.assessmentGridData.RowDefinitions.Count - 1;
				RowDefinition oRow = new RowDefinition();
				Binding oBinding = new Binding("LineHeight");
				oBinding.Source = this;
				oBinding.Mode = BindingMode.OneWay;
				oBinding.Converter = (IValueConverter)this.Resources["cnvDoubleToGridLength"];
				BindingOperations.SetBinding(oRow, RowDefinition.HeightProperty, oBinding);
				this.assessmentGridData.RowDefinitions.Insert(iIndex, oRow);
				AssessmentRowInfo oNewInfo = new AssessmentRowInfo();
				oNewInfo.ColumnControls = new GridCellButton[GetNumberOfLogicalColumns()];
				oNewInfo.DataRow = oRow;
				oRow.Tag = oNewInfo;

				GridCheckBox oCheckBox = new GridCheckBox(this.m_oAllCheckBox.IsChecked.HasValue && this.m_oAllCheckBox.IsChecked.Value, this.m_oStyles);
				oNewInfo.SelectedCheckbox = oCheckBox;

				oBinding = new Binding("Visibility");
				oBinding.Source = this.m_oAllCheckBox;
				oBinding.Mode = BindingMode.OneWay;
				BindingOperations.SetBinding(oCheckBox, UIElement.VisibilityProperty, oBinding);
				RowInfo = oNewInfo;
			}
			else
			{
				iIndex = this.assessmentGridData.RowDefinitions.IndexOf(ExistingRowDefinition);
				RowInfo = (AssessmentRowInfo)ExistingRowDefinition.Tag;
			}

			RowInfo.LIM = AssessmentLine;

			// Status Line Number Price ...
			bool IsCanceled = AssessmentLine != null && LineIsCanceled(AssessmentLine);

			RowInfo.LIDD = (AssessmentLine == null ? null : this.CreateLineItemDisplayData(AssessmentLine));

			// The three fixed cells are drawn first, and the product cells follow at their shifted
			// indexes. The checkbox cell's content is the row's own checkbox, so no text is
			// passed.
			SetColumnData(null, iIndex, COL_INDEX_CHECKBOX, RowInfo, false, IsCanceled);
			string sLineNumber = (AssessmentLine == null ? "1" : RowInfo.LIDD.LineNumber);
			SetColumnData(new List<string>() { sLineNumber }, iIndex, COL_INDEX_LINENUMBER, RowInfo, false, IsCanceled);
			string sPrice = string.Empty;
			// A price is shown only for a real line that has items and complete pricing. Otherwise
			// the cell stays empty, in line with how UpdatePriceTotal treats such lines.
			if (AssessmentLine != null && BusinessLogic.DeterminePricingIncomplete(AssessmentLine) == false && AssessmentLine.LineItems.Count != 0)
				sPrice = RowInfo.LIDD.CustomerExtended;
			SetColumnData(new List<string>() { sPrice }, iIndex, COL_INDEX_PRICE, RowInfo, false, IsCanceled);
			HashSet<int> aiMismatchColumns = null;
			// Mismatch highlighting is worked out once per line, and only when the line's
			// ProductId is below 1. The resulting zero-based set is checked against each product
			// column.
			if (AssessmentLine != null && AssessmentLine.TouchQuote != null && AssessmentLine.TouchQuote.ProductId < 1)
			{
				aiMismatchColumns = GetMismatchColumns(AssessmentLine.TouchQuote.AssessmentMismatches);
			}
			for (int i = 0; i < this.CurrentProduct.Columns.Count; i++)
			{
				List<string> oData = (AssessmentLine == null ? null : oColumnData[i]);
				SetColumnData(oData, iIndex, i + COL_INDEX_FIRST_PRODUCT_DATA, RowInfo, aiMismatchColumns != null && aiMismatchColumns.Contains(i), IsCanceled);
			}

			// The starter row's message control spans from the price column to the end of row 0.
			// Row 0 is correct because the starter is added only when the grid holds nothing but
			// the filler row.
			if (AssessmentLine == null)
			{
				RowInfo.StartupLineControl = new ucMessageWithButton();
				RowInfo.StartupLineControl.OnClick += this.OnStarterLineClick;
				RowInfo.StartupLineControl.Initialize(this.m_oStyles, CenterpointResources.Strings.TQ4WinStartFirstLine);
				Grid.SetRow(RowInfo.StartupLineControl, 0);
				Grid.SetColumn(RowInfo.StartupLineControl, COL_INDEX_PRICE);
				Grid.SetColumnSpan(RowInfo.StartupLineControl, int.MaxValue);
				this.assessmentGridData.Children.Add(RowInfo.StartupLineControl);
			}

			// keep the remaining-data filler below the bottom-most line
			Grid.SetRow(this.RemainingDataContent, this.assessmentGridData.RowDefinitions.IndexOf(this.RemainingDataRow));
		}

		/// <summary>
		/// Clicking the starter message starts a new line through the host, the same as clicking
		/// any starter cell in btnGridCellButton_Click.
		/// </summary>
		private void OnStarterLineClick(object sender, EventArgs e)
		{
			this.HostForm.TriggerNew();
		}

		/// <summary>
		/// Sets the header checkbox from the visible line rows: false if none are checked
		/// (including when there are no lines), null if some are, and true if all are. For example,
		/// three lines checked T, F, T give null. The scan stops as soon as both states have been
		/// seen.
		/// </summary>
		private void RecalculateAllCheckbox()
		{
			if (ProgrammaticallySettingUI == false)
			{
				ProgrammaticallySettingUI = true;
				bool HasCheckedFalse = false;
				bool HasCheckedTrue = false;
				foreach (RowDefinition oRow in GetLineRows(null))
				{
					AssessmentRowInfo oInfo = oRow.Tag as AssessmentRowInfo;
					if (oInfo.SelectedCheckbox != null)
					{
						var bValue = oInfo.SelectedCheckbox.IsChecked;
						if (bValue.Value)
							HasCheckedTrue = true;
						else
							HasCheckedFalse = true;
					}
					if (HasCheckedFalse && HasCheckedTrue)
					{
						// we can stop early because the results are always indeterminate
						break;
					}
				}

				if (!HasCheckedTrue)
					this.m_oAllCheckBox.IsChecked = false;
				else if (HasCheckedFalse)
					this.m_oAllCheckBox.IsChecked = null;
				else
					this.m_oAllCheckBox.IsChecked = true;
				ProgrammaticallySettingUI = false;
			}
		}
		/// <summary>
		/// Copies the header checkbox value onto every visible line checkbox. It iterates a list
		/// snapshot from GetAllLineRows.
		/// </summary>
		private void SetLineCheckBoxesToMatchAll()
		{
			if (ProgrammaticallySettingUI == false)
			{
				ProgrammaticallySettingUI = true;

				// empty / null datatags are excluded from GetLines
				foreach (RowDefinition oRow in GetAllLineRows(null))
				{
					AssessmentRowInfo oInfo = oRow.Tag as AssessmentRowInfo;
					if (oInfo.SelectedCheckbox != null)
					{
						oInfo.SelectedCheckbox.IsChecked = m_oAllCheckBox.IsChecked;
					}
				}

				ProgrammaticallySettingUI = false;
			}
		}

		/// <summary>
		/// Flips the checkbox, treating indeterminate as checked. Pressing the header while only
		/// some lines are checked therefore unchecks everything: null becomes false, and
		/// SetLineCheckBoxesToMatchAll then clears each line.
		/// </summary>
		private void HandleCheckOrUncheckCheckbox (GridCheckBox CheckBoxToChange)
		{
			// flip whatever the value is to its opposite
			bool bNewValue = false;
			if (CheckBoxToChange.IsChecked.HasValue)
				bNewValue = !CheckBoxToChange.IsChecked.Value;

			CheckBoxToChange.IsChecked = bNewValue;
			this.AfterCheckOrUncheckCheckbox(CheckBoxToChange);
		}

		/// <summary>
		/// Syncs the other checkboxes, then adjusts any open options row. Header options stay open
		/// and are recomputed while at least one line is checked, and close once none is. A single
		/// line's options close as soon as any line is checked, so single-line options and
		/// checked-lines mode are never shown together.
		/// </summary>
		private void AfterCheckOrUncheckCheckbox(GridCheckBox CheckBoxToChange)
		{
			if (CheckBoxToChange == this.m_oAllCheckBox)
			{
				SetLineCheckBoxesToMatchAll();
			}
			else
			{
				this.RecalculateAllCheckbox();
			}
			if (this.m_oCurrentOptionsLine != null)
			{
				bool RemoveOptionsRow = false;

				if (m_oCurrentOptionsLine == rowGridHeaderOptions)
				{
					if (m_oAllCheckBox.IsChecked.HasValue == false || m_oAllCheckBox.IsChecked.Value == true)
						RecomputeLineDependentHeaderOptions();
					else
						RemoveOptionsRow = true;
				}
				else
				{
					if (m_oAllCheckBox.IsChecked.HasValue == false || m_oAllCheckBox.IsChecked.Value == true)
						RemoveOptionsRow = true;
				}

				if (RemoveOptionsRow)
					RemoveOptionRow();
			}
		}

		/// <summary>
		/// These flags let the shared cell template style the checkbox, line-number and price
		/// cells. The checkbox column is also treated as the first column.
		/// </summary>
		private void SetGridCellButtonColumnIndexProperties(GridCellButton btn, int ColumnIndex)
		{
			btn.IsFirstColumn = ColumnIndex == COL_INDEX_CHECKBOX;
			btn.IsCheckboxColumn = ColumnIndex == COL_INDEX_CHECKBOX;
			btn.IsLineNumberColumn = ColumnIndex == COL_INDEX_LINENUMBER;
			btn.IsPriceColumn = ColumnIndex == COL_INDEX_PRICE;
		}

		/// <summary>
		/// Each row keeps one cell button per logical column, created on first use and then reused.
		/// Its content is replaced on every call. Grid.Row is set every time, so a moved or redrawn
		/// row's cells follow the given index, but the button is added to the grid only once. The
		/// horizontal divider is drawn on real lines, and on the starter row only for its first two
		/// columns.
		/// </summary>
		private void SetColumnData(List<string> Data, int GridRowIndex, int GridColumnIndex, AssessmentRowInfo RowInfo, bool HasMismatch, bool IsCanceled)
		{
			GridCellButton btn = RowInfo.ColumnControls[GridColumnIndex];
			bool NewButton = btn == null;
			if (NewButton)
			{
				btn = new GridCellButton();
				btn.IsHeader = false;
				btn.HasHorizontalDivider = RowInfo.LIM != null || GridColumnIndex <= COL_INDEX_LINENUMBER;
				this.SetGridCellButtonColumnIndexProperties(btn, GridColumnIndex);
				btn.VerticalAlignment = System.Windows.VerticalAlignment.Stretch;
				btn.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch;
				btn.Click += new RoutedEventHandler(btnGridCellButton_Click);
				btn.Template = (ControlTemplate)this.Resources["ctGridCell"];
				btn.Style = UIHelper.GetStyle(StyleTarget.Button, "GridCell", m_oStyles);
				btn.ImageButtonStyle = UIHelper.GetStyle(StyleTarget.Button, "AssessmentIsConfigured", m_oStyles);
				btn.ImageStyle = UIHelper.GetStyle(StyleTarget.Image, "AssessmentIsConfigured", m_oStyles);
				btn.UnbuiltImage = this.m_oUnbuiltImage;
				RowInfo.ColumnControls[GridColumnIndex] = btn;
			}

			// The small mull image on the line-number cell appears only when the line's stacked
			// unit configuration is present and non-empty. Otherwise the type is reset to 0, so a
			// redraw after the mull is removed clears it.
			if (GridColumnIndex == COL_INDEX_LINENUMBER 
				&& RowInfo != null && RowInfo.LIM != null && RowInfo.LIM.TouchQuote != null && RowInfo.LIM.TouchQuote.AssessmentStackedUnitConfigurationNative != null
				&& RowInfo.LIM.TouchQuote.AssessmentStackedUnitConfigurationNative.Length != 0)
			{
				btn.MullImage = this.m_oSmallMull;
				btn.MullImageType = 1;
			}
			else
			{
				btn.MullImageType = 0;
			}

			btn.IsCanceled = IsCanceled;

			// store data in button content, which is a grid, containing a stackpanel - which we store, and other items
			Grid oGrid = new Grid();

			StackPanel oPanel = new StackPanel();
			StackPanel oControlPanel = null;

			oPanel.Style = UIHelper.GetStyle(StyleTarget.StackPanel, "GridCell", m_oStyles);
			if (Data != null)
			{
				// The text panel's MaxHeight follows the cell's ActualHeight, so a long list of
				// answers is clipped to the row instead of growing it.
				Binding oBinding = new Binding("ActualHeight");
				oBinding.Source = btn;
				oBinding.Mode = BindingMode.OneWay;
				BindingOperations.SetBinding(oPanel, StackPanel.MaxHeightProperty, oBinding);

				for (int i = 0; i < Data.Count; i++)
				{
					GridTextBlock oText = new GridTextBlock();
					oText.IsFirst = (i == 0);
					oText.Text = Data[i];
					oText.Style = UIHelper.GetStyle(StyleTarget.TextBlock, 
						GridColumnIndex == COL_INDEX_LINENUMBER ? LINENUMBER_HEADER_COLUMN_NAME : "LineData", m_oStyles);
					oBinding = new Binding("Foreground");
					oBinding.Source = btn;
					oBinding.Mode = BindingMode.OneWay;
					BindingOperations.SetBinding(oText, TextBlock.ForegroundProperty, oBinding);

					// Text in every column except the checkbox column is highlighted while the
					// row's checkbox is checked.
					if (GridColumnIndex > COL_INDEX_CHECKBOX)
					{
						oBinding = new Binding("IsChecked");
						oBinding.Source = RowInfo.SelectedCheckbox;
						oBinding.Mode = BindingMode.OneWay;
						BindingOperations.SetBinding(oText, GridTextBlock.IsHighlightedProperty, oBinding);
					}
					oPanel.Children.Add(oText);
				}
			}

			var iImageType = GridCellImageType.None;
			if (GridColumnIndex == COL_INDEX_CHECKBOX)
			{
				// Cancelled lines hide their checkbox. The checkbox is moved from its previous
				// panel into the new one, because content is rebuilt on each redraw and a WPF
				// element can have only one parent.
				RowInfo.SelectedCheckbox.Visibility = IsCanceled ? Visibility.Collapsed : Visibility.Visible;

				if (RowInfo.SelectedCheckbox.Parent != null)
				{
					((StackPanel)RowInfo.SelectedCheckbox.Parent).Children.Remove(RowInfo.SelectedCheckbox);
				}
				oPanel.Children.Add(RowInfo.SelectedCheckbox);
			}
			else if (GridColumnIndex == COL_INDEX_LINENUMBER)
			{
				// add the ellipsis image
				oControlPanel = ConstructLineNumberControl(btn,false);

				// The status image on the line-number cell depends on the line's unit
				// configuration. No native configuration shows Unbuilt, a buildable line shows
				// NeedsAttention, and any other configured line shows Configured. Lines without an
				// assessment unit configuration show no image.
				if (RowInfo.LIM != null
					&& RowInfo.LIM.TouchQuote != null
					&& RowInfo.LIM.TouchQuote.HasAssessmentUnitConfiguration())
				{
					if (RowInfo.LIM.UnitConfigurationNative == null)
					{
						iImageType = GridCellImageType.Unbuilt;
					}
					else if (RowInfo.LIM.IsBuildableByTouchQuote())
					{
						iImageType = GridCellImageType.NeedsAttention;
					}
					else
					{
						iImageType = GridCellImageType.Configured;
					}
				}
			}

			// The configuration switch that hides the build button overrides whatever image type
			// was worked out above.
			if (this.HostForm.AppObject.AppConfig.HideTouchQuoteBuildButton)
				btn.ImageType = Convert.ToInt32(GridCellImageType.Hidden);
			else
				btn.ImageType = Convert.ToInt32(iImageType);
			
			btn.HasMismatch = HasMismatch;

			oGrid.Children.Add(oPanel);
			if (oControlPanel != null)
				oGrid.Children.Add(oControlPanel);
			
			btn.Content = oGrid;
			Grid.SetRow(btn, GridRowIndex);
			Grid.SetColumn(btn, GridColumnIndex);
			if (NewButton)
				this.assessmentGridData.Children.Add(btn);
		}
		/// <summary>
		/// Builds the ellipsis shown in line-number cells. The header version is laid out
		/// horizontally and centred with a top margin and uses the black icon. The line version is
		/// stacked and bottom-aligned and uses the tinted icon.
		/// </summary>
		private StackPanel ConstructLineNumberControl(Button SourceGridCellButton, bool forHeader)
		{
			// add the ellipsis image
			StackPanel oControlPanel = new StackPanel();
			if (forHeader)
			{
				oControlPanel.Orientation = System.Windows.Controls.Orientation.Horizontal;
				oControlPanel.HorizontalAlignment = System.Windows.HorizontalAlignment.Center;
				oControlPanel.Margin = new Thickness(0, 8, 0, 0);
			}
			else
			{
				oControlPanel.Orientation = System.Windows.Controls.Orientation.Vertical;
				oControlPanel.VerticalAlignment = System.Windows.VerticalAlignment.Bottom;
			}

			Image oImage = new Image();
			oImage.Height = 12;
			oImage.Width = 60;
			oImage.Margin = new Thickness(0, 0, 0, 12);
			if (forHeader)
				oImage.Source = this.m_oThreeDotButtonBlack;
			else
				oImage.Source = this.m_oThreeDotButton;
			
			oControlPanel.Children.Add(oImage);

			return oControlPanel;
		}

		/// <summary>
		/// Returns a zero-width column when customer prices are hidden. Otherwise a sample amount
		/// is formatted as currency in the current culture, measured in the control's font,
		/// multiplied by PriceColumnYardstickMultiplier and rounded to whole pixels. For example, a
		/// 70.4 px measurement with a multiplier of 1.3 gives 91.52, which becomes 92 px.
		/// </summary>
		private GridLength GetPriceColumnWidth()
		{
			if (this.HideCustomerPrice)
			{
				return new GridLength(0, GridUnitType.Pixel);
			}

			var sizedPrice = MeasureTextWidth(20202.2.ToString("C"), (FontFamily)GetValue(FontFamilyProperty), 
				FontStyles.Normal, FontWeights.Regular, FontStretches.Normal, (double)GetValue(FontSizeProperty));
			return new GridLength(Math.Round(sizedPrice.Width * this.PriceColumnYardstickMultiplier, 0), GridUnitType.Pixel);
		}

		/// <summary>
		/// The row comes from the clicked cell's Grid.Row, so cells must carry correct row indexes
		/// (see RenumberRowIndices). A starter cell starts a new line. The checkbox cell toggles
		/// the row and refreshes the total. The line-number cell opens or closes that line's
		/// options. Product cells start an edit.
		/// </summary>
		private async void btnGridCellButton_Click(object sender, RoutedEventArgs e)
		{
			GridCellButton oButton = (GridCellButton)sender;
			RowDefinition oRow = this.assessmentGridData.RowDefinitions[Grid.GetRow(oButton)];
			AssessmentRowInfo oInfo = (AssessmentRowInfo)oRow.Tag;

			// create new line in place of starter line
			if (oInfo.LIM == null)
			{
				HostForm.TriggerNew();
			}
			else
			{
				int iIndex = Grid.GetColumn(oButton);
				if (iIndex == COL_INDEX_CHECKBOX)
				{
					if (oInfo != null && oInfo.SelectedCheckbox != null)
					{
						this.HandleCheckOrUncheckCheckbox(oInfo.SelectedCheckbox);
						this.UpdatePriceTotal();
					}
				}
				else if (iIndex == COL_INDEX_LINENUMBER)
				{
					// Clicking the same line's ellipsis again closes its options. Opening them
					// first unchecks every line, because single-line options are closed whenever
					// any line is checked.
					if (m_oCurrentOptionsLine != null && m_oCurrentOptionsLine.Tag == oInfo)
						RemoveOptionRow();
					else
					{
						m_oAllCheckBox.IsChecked = false;
						AfterCheckOrUncheckCheckbox(m_oAllCheckBox);
						AddOptionRow(oInfo);
					}
				}
				else if (iIndex >= COL_INDEX_FIRST_PRODUCT_DATA && iIndex < this.assessmentGrid.ColumnDefinitions.Count - 1)
				{
					RemoveOptionRow();

					// an unchecked line can only be edited while no line is checked
					if (oInfo.SelectedCheckbox.IsChecked.Value == false
						&& (m_oAllCheckBox.IsChecked.HasValue && m_oAllCheckBox.IsChecked.Value == false) == false)
					{
						await HostForm.ShowMessageBoxAsync(CenterpointResources.Strings.OnlySelectedLinesCanBeEdited, System.Windows.Forms.MessageBoxButtons.OK);
						return;
					}

					// The clicked row is excluded, and the other checked lines are gathered to be
					// edited together. A line is included if it has an assessment without
					// configuration, or if the configuration allows configured assessments to be
					// edited.
					List<clsLineItemMaster> AdditionalCheckedLines = null;

					bool bChecked;
					foreach (RowDefinition oRowToConsider in this.GetLineRows(oRow))
					{
						AssessmentRowInfo oInfoToConsider = (AssessmentRowInfo)oRowToConsider.Tag;
						bChecked = oInfoToConsider.SelectedCheckbox.IsChecked.GetValueOrDefault(false);
						if (bChecked)
						{
							if (oInfoToConsider.LIM.HasAssessmentWithoutConfiguration()
								|| this.HostForm.AppObject.AppConfig.TouchQuoteAssessmentsAreReadOnlyOnceConfigured == false)
							{
								if (AdditionalCheckedLines == null)
									AdditionalCheckedLines = new List<clsLineItemMaster>();
								AdditionalCheckedLines.Add(oInfoToConsider.LIM);
							}
						}
					}

					// The column definition's Tag holds the AssessmentTQColumn that
					// AddColumnHeader stored for this product column.
					AssessmentTQColumn oColumn = (AssessmentTQColumn) this.assessmentGridData.ColumnDefinitions[iIndex].Tag;
					this.OnInitiateEditAssessment(oColumn, oInfo.LIM, oRow, AdditionalCheckedLines, false);
				}
			}
		}

		/// <summary>
		/// Acts only when the cell's image type is 2, and marks the routed click handled so the
		/// enclosing cell button's click handler does not also run. Messages are collected for the
		/// line and shown in a modal dialog. Fixed columns have no column Tag, so on the
		/// line-number cell oColumn is null and every mismatch of the line is listed.
		/// </summary>
		private void btnImgStatus_Click(object sender, RoutedEventArgs e)
		{
			GridCellButton oButton = TouchQuoteWPFShared.FindVisualParent<GridCellButton>(sender);
			if (oButton.ImageType == 2)
			{
				e.Handled = true;
				RowDefinition oRow = this.assessmentGridData.RowDefinitions[Grid.GetRow(oButton)];
				AssessmentRowInfo oInfo = (AssessmentRowInfo)oRow.Tag;
				int iIndex = Grid.GetColumn(oButton);
				clsLineItemMaster oLIM = oInfo.LIM;

				AssessmentTQColumn oColumn = this.assessmentGridData.ColumnDefinitions[iIndex].Tag as AssessmentTQColumn;

				Dictionary<AssessmentTQQuestion, string> oDictionary = null;
				List<string> oMessages = new List<string>();

				// Only the line-number cell adds line-wide messages: invalid configuration, hard
				// stops (any stop type other than None or Soft), and limitations above warning
				// level.
				if (iIndex == COL_INDEX_LINENUMBER)
				{
					if (oLIM.HasAssessmentWithoutConfiguration())
					{
						oMessages.Add(CenterpointResources.Strings.TQ4WinLineMessageConfigurationIsInvalid);
					}
					if (oLIM.StopType != StopTypeEnum.None && oLIM.StopType != StopTypeEnum.Soft)
					{
						oMessages.Add(CenterpointResources.Strings.TQ4WinLineMessageHardStops);
					}
					foreach (LimitationForUpdatePK oLimit in UpdatePKBusinessLogic.UpdatePKBusinessLogic.GetResultLimitations(oLIM))
					{
						if (oLimit.LimitationLevel != LimitationLevels.Warning)
							oMessages.Add(oLimit.Message);
					}
				}

				if (oLIM.TouchQuote != null && oLIM.TouchQuote.AssessmentMismatches != null && oLIM.TouchQuote.ProductId < 1)
				{
					foreach (Tuple<AssessmentTQQuestion, AssessmentMismatchQuestion> Mismatch in GetMismatchesForColumn(oColumn, oLIM.TouchQuote.AssessmentMismatches))
					{
						AssessmentTQQuestion oTQQuestion = Mismatch.Item1;
						AssessmentMismatchQuestion oMismatch = Mismatch.Item2;

						string sDescription;
						switch (oMismatch.MismatchType)
						{
							case AssessmentMismatchQuestion.AssessmentMismatchTypes.Failed:
								sDescription = CenterpointResources.Strings.TQ4WinLineMessageFailedToGenerateMismatches;
								break;
							case AssessmentMismatchQuestion.AssessmentMismatchTypes.UnmappedProduct:
								sDescription = GeneralUIResources.Strings.TQ4WinMismatchUnmappedProduct;
								break;
							case AssessmentMismatchQuestion.AssessmentMismatchTypes.DifferentAnswer:
							case AssessmentMismatchQuestion.AssessmentMismatchTypes.NotFound:
								// Answers for the line are generated only once per click, and only
								// when a question-type mismatch actually needs one.
								if (oDictionary == null)
								{
									oDictionary = BusinessLogic.GenerateGridInformationForLine(this.AssessmentTQGridConfiguration.Find(x => x.BrandId == oLIM.TouchQuote.AssessmentBrandID), oLIM, out var oProduct);
								}
								// Falls back to the mismatch's backend name when no question
								// matched, and to the unknown-answer text when the line has no
								// answer for that question.
								string sQuestion = oTQQuestion == null ? oMismatch.BackendName : oTQQuestion.QuestionName;
								string sAnswer = string.Empty;
								if (oTQQuestion != null)
									oDictionary.TryGetValue(oTQQuestion, out sAnswer);
								if (string.IsNullOrEmpty(sAnswer))
									sAnswer = GeneralUIResources.Strings.TQ4WinMismatchUnknownAnswer;
								sDescription = string.Format(GeneralUIResources.Strings.TQ4WinMismatchQuestionOrDimensionMessage, sQuestion, sAnswer);
								break;
							default:
								sDescription = string.Format(CenterpointResources.Strings.TQ4WinLineMessageInvalidMismatchType, oMismatch.MismatchType.ToString());
								break;
						}
						oMessages.Add(sDescription);
					}
				}

				HostForm.RunModalDialogControlAsync(new ucLineNeedsAttentionInformation(oMessages, this.m_oStyles, this.InTouchMode));
			}
		}

		/// <summary>
		/// Copies the lazy enumeration into a list, so the caller iterates a fixed set even if rows
		/// change while it works.
		/// </summary>
		private List<RowDefinition> GetAllLineRows(RowDefinition SkipRow)
		{
			List<RowDefinition> oLines = new List<RowDefinition>();
			foreach (RowDefinition oRow in GetLineRows(SkipRow))
				oLines.Add(oRow);
			return oLines;
		}

		/// <summary>
		/// Yields rows that hold a real line. It skips the starter row, the filler row, the given
		/// SkipRow, and the open line options row. That row's Tag is the same info as its line's
		/// row, so without this check the line would be returned twice.
		/// </summary>
		private IEnumerable<RowDefinition> GetLineRows(RowDefinition SkipRow)
		{
			foreach (RowDefinition oRow in this.assessmentGridData.RowDefinitions)
			{
				AssessmentRowInfo oInfo = oRow.Tag as AssessmentRowInfo;
				var Skip = false;
				if (oInfo.LIM == null)
					Skip = true;
				else if (SkipRow != null && SkipRow == oRow)
					Skip = true;
				else if (oRow == this.RemainingDataRow)
					Skip = true;
				else if (this.m_oCurrentOptionsLine != null && this.m_oCurrentOptionsLine == oRow)
					Skip = true;

				if (Skip == false)
					yield return oRow;
			}
		}

		// either returns a list containing data for a single RowDefinitionInfo, or for all which have a checked state
		private List<AssessmentRowInfo> GetOptionsRows(AssessmentRowInfo CurrentOptionsLineInfo)
		{
			List<AssessmentRowInfo> oInfo = new List<AssessmentRowInfo>();
			if (CurrentOptionsLineInfo == null)
			{
				// In header mode only rows whose checkbox is definitely checked are returned;
				// unchecked rows and rows in the indeterminate state are both left out.
				foreach (RowDefinition oRow in GetLineRows(null))
				{
					AssessmentRowInfo oRowInfo = (AssessmentRowInfo)oRow.Tag;
					if (oRowInfo.SelectedCheckbox.IsChecked.HasValue)
					{
						if (oRowInfo.SelectedCheckbox.IsChecked.Value)
							oInfo.Add(oRowInfo);
					}
				}
			}
			else
			{
				oInfo.Add(CurrentOptionsLineInfo);
			}
			return oInfo;
		}

		/// <summary>
		/// Fallback measurement that lets WPF lay out the text, including font fallback for
		/// characters the typeface lacks.
		/// </summary>
		private static Size MeasureTextWidthFormattedText(string text, FontFamily fontFamily, FontStyle fontStyle, FontWeight fontWeight, FontStretch fontStretch, double fontSize)
		{
			FormattedText oForm = new FormattedText(
				text,
				System.Globalization.CultureInfo.CurrentCulture,
				FlowDirection.LeftToRight,
				new Typeface(fontFamily, fontStyle, fontWeight, fontStretch),
				fontSize,
				System.Windows.Media.Brushes.Black);
			return new Size(oForm.Width, oForm.Height);
		}

		/// <summary>
		/// Adds up each character's advance width, given in em units, times the font size, and
		/// takes the tallest advance height. If the typeface has no glyph typeface or lacks any
		/// character, it uses the FormattedText fallback instead. For example, four digits with an
		/// advance of 0.556 em at size 12 measure 4 × 0.556 × 12 ≈ 26.7 px wide.
		/// </summary>
		public static Size MeasureTextWidth(string text, FontFamily fontFamily, FontStyle fontStyle, FontWeight fontWeight, FontStretch fontStretch, double fontSize)
		{
			Typeface oTypeface = new Typeface(fontFamily, fontStyle, fontWeight, fontStretch);
			GlyphTypeface oGlyphTypeface;

			// Attempt to get a GlyphTypeface. If this method returns false, then there's no single GlyphTypeface that supports 
			// all the glyphs required for this text, in which case fallback to FormattedText.
			if (!oTypeface.TryGetGlyphTypeface(out oGlyphTypeface))
				return MeasureTextWidthFormattedText(text, fontFamily, fontStyle, fontWeight, fontStretch, fontSize);

			double totalWidth = 0;
			double height = 0;
			for (int n = 0; n < text.Length; n++)
			{
				ushort glyphIndex;
				if (!oGlyphTypeface.CharacterToGlyphMap.TryGetValue(text[n], out glyphIndex))
					return MeasureTextWidthFormattedText(text, fontFamily, fontStyle, fontWeight, fontStretch, fontSize);

				double width = oGlyphTypeface.AdvanceWidths[glyphIndex] * fontSize;

				double charHeight = oGlyphTypeface.AdvanceHeights[glyphIndex] * fontSize;
				if (charHeight > height)
					height = charHeight;

				totalWidth += width;
			}
			return new Size(totalWidth, height);
		}
		/// <summary>
		/// Adds a data column and a header column at the same index. The data column carries the
		/// DataTag and binds its width to the header cell's ActualWidth, keeping the two grids
		/// aligned. Index 0 creates a new header checkbox, replacing m_oAllCheckBox on every
		/// rebuild, which is why rows and bindings are rebuilt after it. Index 1 creates the header
		/// ellipsis panel. Any other index gets a wrapped, centred text header.
		/// </summary>
		private void AddColumnHeader(string HeaderText, object DataTag, string ColumnName, GridLength ColumnWidth)
		{
			int iIndex = this.assessmentGrid.ColumnDefinitions.Count;

			ColumnDefinition oDataCol = new ColumnDefinition();
			oDataCol.Name = "colData" + ColumnName;
			oDataCol.Tag = DataTag;
			this.assessmentGridData.ColumnDefinitions.Add(oDataCol);

			ColumnDefinition oHeaderCol = new ColumnDefinition();
			oHeaderCol.Name = "col" + ColumnName;
			oHeaderCol.Width = ColumnWidth;
			this.assessmentGrid.ColumnDefinitions.Add(oHeaderCol);

			GridCellButton btn = new GridCellButton();
			btn.IsHeader = true;
			btn.HasHorizontalDivider = false;
			this.SetGridCellButtonColumnIndexProperties(btn, iIndex);
			btn.HorizontalAlignment = HorizontalAlignment.Stretch;
			btn.VerticalAlignment = VerticalAlignment.Stretch;
			btn.Click += new RoutedEventHandler(GridHeader_Click);
			btn.Template = (ControlTemplate)this.Resources["ctGridCell"];
			btn.Style = UIHelper.GetStyle(StyleTarget.Button, "GridCell", this.m_oStyles);

			UIElement oPanel;
			if (iIndex == COL_INDEX_CHECKBOX)
			{
				this.m_oAllCheckBox = new GridCheckBox(false, this.m_oStyles);
				oPanel = this.m_oAllCheckBox;
			}
			else if (iIndex == COL_INDEX_LINENUMBER)
			{
				this.m_oMainSelectorButtonPanel = ConstructLineNumberControl(btn,true);
				oPanel = this.m_oMainSelectorButtonPanel;
			}
			else
			{
				GridTextBlock oText = new GridTextBlock();
				oText.IsFirst = true;
				oText.Text = HeaderText;
				oText.HorizontalAlignment = System.Windows.HorizontalAlignment.Center;
				oText.VerticalAlignment = System.Windows.VerticalAlignment.Center;
				oText.TextAlignment = System.Windows.TextAlignment.Center;
				oText.TextWrapping = System.Windows.TextWrapping.Wrap;
				oText.TextTrimming = System.Windows.TextTrimming.CharacterEllipsis;
				oText.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "GridColumnHeader", m_oStyles);
				// Product column headers highlight according to the header checkbox state through
				// NullableBoolToBool. GridHeader_Click uses that highlight to tell whether
				// checked-lines edit mode applies.
				if (iIndex >= COL_INDEX_FIRST_PRODUCT_DATA)
				{
					Binding oBinding = new Binding("IsChecked");
					oBinding.Source = this.m_oAllCheckBox;
					oBinding.Converter = new NullableBoolToBool(true);
					oBinding.Mode = BindingMode.OneWay;
					BindingOperations.SetBinding(oText, GridTextBlock.IsHighlightedProperty, oBinding);
				}
				if (ColumnName == PRICE_HEADER_COLUMN_NAME)
				{
					Binding oBinding = new Binding("PriceHeaderText");
					oBinding.Source = this;
					oBinding.Mode = BindingMode.OneWay;
					BindingOperations.SetBinding(oText, TextBlock.TextProperty, oBinding);
				}
				oPanel = oText;
			}

			btn.Content = oPanel;
			Grid.SetRow(btn, 0);
			Grid.SetColumn(btn, iIndex);
			this.assessmentGrid.Children.Add(btn);

			Binding oDataBinding = new Binding("ActualWidth");
			oDataBinding.Source = btn;
			oDataBinding.Converter = (IValueConverter)this.Resources["cnvDoubleToGridLength"];
			oDataBinding.Mode = BindingMode.OneWay;
			BindingOperations.SetBinding(oDataCol, ColumnDefinition.WidthProperty, oDataBinding);
		}

		/// <summary>
		/// A highlighted product header forwards the click to the first checked, editable line's
		/// cell in the same column. That cell handler then gathers the remaining checked lines as
		/// additional lines. The checkbox header toggles all lines. The ellipsis header opens or
		/// closes the header options when the grid is not read-only.
		/// </summary>
		private void GridHeader_Click(object sender, RoutedEventArgs e)
		{
			GridCellButton btn = (GridCellButton)sender;
			if (btn.Content is GridTextBlock)
			{
				GridTextBlock oTextBlock = (GridTextBlock)btn.Content;
			
				if (oTextBlock.IsHighlighted)
				{
					// edit all checked mode: start editing this column on the first editable checked line
					foreach (RowDefinition oRow in this.GetLineRows(null))
					{
						AssessmentRowInfo Info = (AssessmentRowInfo)oRow.Tag;
						bool bChecked = Info.SelectedCheckbox.IsChecked.Value;
						if (bChecked)
						{
							// Uses the same editability rule as product cell clicks, so the line
							// that leads the edit is one the cell handler would itself accept as
							// an additional line.
							if (Info.LIM == null
								|| Info.LIM.HasAssessmentWithoutConfiguration()
								|| HostForm.AppObject.AppConfig.TouchQuoteAssessmentsAreReadOnlyOnceConfigured == false)
							{
								btnGridCellButton_Click(Info.ColumnControls[Grid.GetColumn(btn)], null);
								return;
							}
						}
					}
				}
			}
			// a press on the general checkbox toggles all lines
			else if (btn.Content is GridCheckBox)
			{
				this.HandleCheckOrUncheckCheckbox(this.m_oAllCheckBox);
				this.UpdatePriceTotal();
			}
			else
			{
				if (this.IsReadOnly == false)
				{
					// The header options row is the open options row with a null Tag. Header
					// options open only when at least one line is checked.
					if (m_oCurrentOptionsLine != null && m_oCurrentOptionsLine.Tag == null)
					{
						RemoveOptionRow();
					}
					else
					{
						if (GetOptionsRows(null).Count > 0)
							AddOptionRow(null);
					}
				}
			}
		}

		/// <summary>
		/// Lifts the bottom-right buttons by the product-type row's height. When
		/// NumberOfVisibleLines is set, LineHeight becomes (data row height + product-type row
		/// height) / N; for example, (500 + 100) / 6 gives 100 px per line. It then estimates the
		/// lines' total height, counting the computed line height for line rows and the actual
		/// height for the options row. The filler row's height is chosen from that estimate.
		/// </summary>
		private void assessmentGrid_LayoutUpdated(object sender, EventArgs e)
		{
			if (this.IsDisplaying)
			{
				this.dpBottomRightButtons.Margin = new Thickness(0, 0, 0, rowProductTypes.ActualHeight);
				GridLength RemainingHeight = new GridLength(1, GridUnitType.Star);
				
				bool limitSizeOfGrid = NumberOfVisibleLines > 0;
				double dLineHeight = 0;
				//Need to dynamically set line height determined by the assessmentGridData(scrollviewer) and the
				//product type buttons, since their heights can only dynamically determined at runtime.
				if (limitSizeOfGrid)
                {
					dLineHeight = (rowData.ActualHeight + rowProductTypes.ActualHeight) / NumberOfVisibleLines;
					this.LineHeight = dLineHeight;
				}
				if (this.assessmentGridData.RowDefinitions.Count > 0)
				{
					double dTotalHeight = 0;
					foreach (RowDefinition oRow in this.assessmentGridData.RowDefinitions)
					{
						if (oRow != this.RemainingDataRow)
						{
							if (!limitSizeOfGrid || (this.m_oCurrentOptionsLine != null && this.m_oCurrentOptionsLine == oRow))
								dTotalHeight += oRow.ActualHeight;
							else
								dTotalHeight += dLineHeight;
						}
					}
					// Measures how much of the scroll viewer lies below the top of the
					// bottom-right buttons. Once the lines reach into that band, the filler row is
					// given exactly that height, so the last line can scroll clear of the buttons.
					// For example, with a 600 px viewport and an 80 px band, lines totalling 550
					// px (at least 520) make the filler 80 px. Otherwise the filler stays
					// star-sized.
					Point oBottomOfGrid = dpBottomRightButtons.TranslatePoint(new Point(0, 0), scrollViewerData);
					double dHeightOfAvailableArea = scrollViewerData.ActualHeight - oBottomOfGrid.Y;
					if (dHeightOfAvailableArea > 0)
					{
						if (dTotalHeight >= scrollViewerData.ScrollViewer.ViewportHeight - dHeightOfAvailableArea)
						{
							RemainingHeight = new GridLength(dHeightOfAvailableArea, GridUnitType.Pixel);
						}
					}
				}
				this.RemainingDataRow.Height = RemainingHeight;
			}
		}

		/// <summary>
		/// Reassigns Grid.Row after rows are inserted or removed, since Grid placement is by index.
		/// A row whose Tag equals the previous row's is the line options row, so the option
		/// controls move there; the filler's rectangle and each line's cells follow their own rows.
		/// For example, rows [L1, L2, Opt(L2), L3, filler] put the options at 2, L3's cells at 3
		/// and the filler at 4.
		/// </summary>
		private void RenumberRowIndices()
		{
			int iIndex = 0;
			AssessmentRowInfo oLastInfo = null;
			foreach (RowDefinition oRow in this.assessmentGridData.RowDefinitions)
			{
				AssessmentRowInfo oInfo = (AssessmentRowInfo)oRow.Tag;
				if (oRow == this.RemainingDataRow)
				{
					Grid.SetRow(RemainingDataContent, iIndex);
				}
				else if (oLastInfo == oInfo)
				{
					Grid.SetRow(rectOptionRow, iIndex);
					Grid.SetRow(btnOptionArrow, iIndex);
					Grid.SetRow(spHeaderOptions, iIndex);
				}
				else
				{
					foreach (GridCellButton oControl in oInfo.ColumnControls)
					{
						Grid.SetRow(oControl, iIndex);
					}
				}
				oLastInfo = oInfo;
				iIndex++;
			}
		}

		/// <summary>
		/// Rebuilds display data and the line-number cell for every row except the last (the
		/// filler) and the open options row. Displayed numbers then follow the quote's numbering
		/// after lines are removed.
		/// </summary>
		private void RenumberLineNumberColumns()
		{
			for (int i = 0; i < this.assessmentGridData.RowDefinitions.Count - 1; i++)
			{
				RowDefinition oRow = this.assessmentGridData.RowDefinitions[i];
				if (oRow != this.m_oCurrentOptionsLine)
				{
					AssessmentRowInfo oInfo = (AssessmentRowInfo)oRow.Tag;
					oInfo.LIDD = this.CreateLineItemDisplayData(oInfo.LIM);

					var bIsCanceled = this.LineIsCanceled(oInfo.LIM);
					SetColumnData(new List<string>() { oInfo.LIDD.LineNumber }, i, COL_INDEX_LINENUMBER, oInfo, false, bIsCanceled);
				}
			}
		}

		/// <summary>
		/// For question-type mismatches, the search looks for a question by ID first. Within a
		/// column, the first name match is kept while scanning continues for an ID match. The first
		/// column with any match ends the search, so a name match in an earlier column wins over an
		/// ID match in a later one. Other mismatch types, and question mismatches with no match,
		/// are returned only when Column is null, with a null question.
		/// </summary>
		private IEnumerable<Tuple<AssessmentTQQuestion, AssessmentMismatchQuestion>> GetMismatchesForColumn(AssessmentTQColumn Column, AssessmentMismatchQuestionList Mismatches)
		{
			// this is needed because a mismatch might be a dimension which is not actually mapped to a question
			if (Mismatches != null && Mismatches.Count > 0)
			{
				foreach (AssessmentMismatchQuestion oMismatch in Mismatches)
				{
					bool bReturned = false;
					AssessmentTQQuestion oDesiredQuestion = null;
					if (oMismatch.MismatchType == AssessmentMismatchQuestion.AssessmentMismatchTypes.DifferentAnswer
						|| oMismatch.MismatchType == AssessmentMismatchQuestion.AssessmentMismatchTypes.NotFound)
					{
						Guid oDesiredID = oMismatch.ID;
						string sDesiredName = oMismatch.BackendName;
						var oColumnsToConsider = new List<AssessmentTQColumn>();
						if (Column == null)
						{
							for (int i = 0; i < this.CurrentProduct.Columns.Count; i++)
							{
								oColumnsToConsider.Add(this.CurrentProduct.Columns[i]);
							}
						}
						else
						{
							oColumnsToConsider.Add(Column);
						}
						foreach (AssessmentTQColumn oConsidering in oColumnsToConsider)
						{
							foreach (AssessmentTQQuestion oQuestion in oConsidering.Questions)
							{
								if (oQuestion.QuestionID == oDesiredID)
								{
									oDesiredQuestion = oQuestion;
									break;
								}
								else if (oDesiredQuestion == null && oQuestion.QuestionName == sDesiredName)
								{
									oDesiredQuestion = oQuestion;
								}
							}
							if (oDesiredQuestion != null)
							{
								bReturned = true;
								break;
							}
						}
					}
					if (oDesiredQuestion == null && Column == null)
						bReturned = true;
					if (bReturned)
						yield return new Tuple<AssessmentTQQuestion, AssessmentMismatchQuestion>(oDesiredQuestion, oMismatch);
				}
			}
		}

		// determine this set of mismatches once rather than once per cell
		private HashSet<int> GetMismatchColumns(AssessmentMismatchQuestionList Mismatches)
		{
			HashSet<int> oSet = new HashSet<int>();
			if (Mismatches != null && Mismatches.Count > 0)
			{
				foreach (AssessmentMismatchQuestion oMismatch in Mismatches)
				{
					if (oMismatch.MismatchType == AssessmentMismatchQuestion.AssessmentMismatchTypes.DifferentAnswer
						|| oMismatch.MismatchType == AssessmentMismatchQuestion.AssessmentMismatchTypes.NotFound)
					{
						Guid oDesiredID = oMismatch.ID;
						string sDesiredName = oMismatch.BackendName;
						int iColumn = -1;
						for (int i = 0; i < this.CurrentProduct.Columns.Count; i++)
						{
							AssessmentTQQuestion oDesiredQuestion = null;
							foreach (AssessmentTQQuestion oQuestion in this.CurrentProduct.Columns[i].Questions)
							{
								if (oQuestion.QuestionID == oDesiredID)
								{
									oDesiredQuestion = oQuestion;
									break;
								}
								else if (oDesiredQuestion == null && oQuestion.QuestionName == sDesiredName)
								{
									oDesiredQuestion = oQuestion;
								}
							}
							if (oDesiredQuestion != null)
							{
								iColumn = i;
								break;
							}
						}
						if (iColumn != -1)
							oSet.Add(iColumn);
					}
				}
			}
			return oSet;
		}
		/// <summary>
		/// Returns the line whose options are open, or null in header mode, which option handlers
		/// read as "all checked lines". It must be called before RemoveOptionRow, which clears both
		/// the Tag and the field.
		/// </summary>
		private AssessmentRowInfo GetCurrentOptionsLine()
		{
			return (AssessmentRowInfo)m_oCurrentOptionsLine.Tag;
		}

		/// <summary>
		/// The prompt shows the current quantity rounded to an integer by Convert.ToInt32, which
		/// rounds halves to even: 2.5 shows "2" and 3.5 shows "4". The options row closes after the
		/// dialog. A confirmed value is processed, and if it was applied, the row is redrawn in
		/// place with the line that was returned, which may be a new object, and the total is
		/// refreshed.
		/// </summary>
		private async void btnOptionQuantity_Click(object sender, RoutedEventArgs e)
		{
			AssessmentRowInfo oRowInfo = GetCurrentOptionsLine();
			clsLineItemMaster oLIM = oRowInfo.LIM;
			clsUser oUser = HostForm.AppObject.User;
			var fOldQuantity = oLIM.Quantity;
			ucPromptNumber oControl = new ucPromptNumber(this.m_oStyles, CenterpointResources.Strings.TQ4WinQuantityPrompt,
				Convert.ToInt32(oRowInfo.LIM.Quantity).ToString(), oLIM.QuantityCanHaveDecimal, IsReadOnly, false);
			await this.HostForm.RunModalDialogControlAsync(oControl);
			this.RemoveOptionRow();
			if (oControl.Number.HasValue)
			{
				var oResult = await ProcessQuantityChangeAsync(fOldQuantity, oControl.Number.Value, oLIM, this.ProgrammingPoints, this.HostForm.AppObject, this.CurrentQuote);
				oLIM = oResult.Item2;
				if (oResult.Item1)
				{
					AddAssessmentLine(oLIM, oRowInfo.DataRow, this.CurrentProduct, true);
					UpdatePriceTotal();
				}
			}
		}

		/// <summary>
		/// The change is tried only when these conditions hold in order. The user may change lines
		/// past their last revision date, or the line is not past it. The line is unlocked or not
		/// rapid-response. The line is past that date, or is unlocked and not MissingPK. Finally,
		/// the programming-point hook approves. Only the date restriction produces a message; other
		/// refusals return false silently. The result pairs the applied flag with the line, which
		/// the configurator path may replace through its ref argument.
		/// </summary>
		private async Task<Tuple<bool, clsLineItemMaster>> ProcessQuantityChangeAsync(float fOldQuantity, float fNewQuantity,
			clsLineItemMaster Line, ProgrammingPoints.AProgrammingPoints ProgrammingPoints, ApplicationObject.clsApplicationObject AppObject,
			clsQuotation oQuote)
		{
			var Return = false;
			clsLineItemMaster oLIM = Line;
			bool bApplied = true;
			clsApplicationConfiguration oAppConfig = AppObject.AppConfig;
			clsUser oUser = AppObject.User;
			float fQuoteDiscount;
			fQuoteDiscount = -1F;
			bool UseCustomerListPriceCodes = AppObject.UseCustomerListPriceCodes(oQuote.ClientID);
			// A revision date counts only when it is set (not DateTime.MinValue) and falls before
			// today.
			bool IsPastLRD = oLIM.EarliestLastRevisionDate != DateTime.MinValue && oLIM.EarliestLastRevisionDate < DateTime.Today;
			if (oUser.ValidateSecurity("CanChangeOrderAfterLRD") || IsPastLRD == false)
			{
				if (oLIM.IsLocked == false || oLIM.RapidResponse == false)
				{
					if (IsPastLRD || (!oLIM.IsLocked && !oLIM.MissingPK))
					{
						if (ProgrammingPoints.BeforeLIMQuantityChange(oQuote, oLIM, AppObject))
						{
							// Lines that call their configurator on a quantity change go through
							// it. Success means the returned message is empty, and an unknown
							// configurator counts as not applied. After success, pricing and
							// margin are updated between the before and after margin hooks, and
							// the line is written back to the quote.
							if (oLIM.CallConfiguratorOnQtyChange)
							{
								ConfiguratorStruct oInfo = AppObject.LocalDataAccess.GetVersionInfo(oLIM.ConfiguratorVersion);
								if (oInfo != null && oInfo.ConfiguratorID != Guid.Empty)
								{
									CallOldParadigm.CallConfigurator oCall;
									CommonLibrary.ConfiguratorStructList allConfigurators = AppObject.LocalDataAccess.GetAllConfigurators(true, false);
									var htblConfigurators = new Hashtable();
									foreach (ConfiguratorStruct t in allConfigurators)
									{
										htblConfigurators.Add(t.ConfiguratorID, t);
									}
									oCall = new CallOldParadigm.CallConfigurator(oInfo, AppObject, ProgrammingPoints, oQuote, htblConfigurators);
									string sMessage = string.Empty;
									oCall.ApplyQuantityChange(ref oLIM, fNewQuantity, ref sMessage);
									bApplied = (sMessage == null || sMessage.Length == 0);
								}
								else
									bApplied = false;

								if (bApplied)
								{
									if (HelperClasses.PricingHelper.CanUpdateQuoteDiscount(fQuoteDiscount, oQuote, AppObject))
									{
										CommonLibrary.Pricing.UpdatePricing(oLIM, fQuoteDiscount,
											oAppConfig.DiscountUserEnteredParts);
									}
									BeforeUpdateMarginParameters oBUMP =
										new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.TouchQuoteAddQuantity, oQuote,
											oLIM, null, AppObject);
									ProgrammingPoints.BeforeUpdateMargin(oBUMP);
									AppObject.UpdateMarginFromQuote(oLIM, oQuote, true, UseCustomerListPriceCodes);
									AfterUpdateMarginParameters oAUMP =
										new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.TouchQuoteAddQuantity, oQuote, oLIM,
											null, AppObject);
									ProgrammingPoints.AfterUpdateMargin(oAUMP);
									oQuote.EditLineItemMaster(oLIM);
									ProgrammingPoints.AfterLIMQuantityChange(oQuote, oLIM, AppObject, fOldQuantity);
									// When the quote can hold returns, the line becomes a Return
									// as soon as any item has a negative quantity, and None
									// otherwise. The other path repeats the same rule.
									if (oQuote.CanContainReturns(AppObject.AppConfig.AllowReturnsOnServiceOrders))
									{
										bool bFlag = false;
										foreach (clsLineItem oLI in oLIM.LineItems)
										{
											if (oLI.Quantity < 0)
											{
												bFlag = true;
												break;
											}
										}
										if (bFlag)
											oLIM.ReturnLIM = CommonLibrary.Quotation.ReturnLIMTypes.Return;
										else
											oLIM.ReturnLIM = CommonLibrary.Quotation.ReturnLIMTypes.None;
									}
								}
							}
							else
							{
								// Without a configurator, each item keeps its ratio to the line
								// quantity: Multiplier = item quantity / old quantity, and new
								// item quantity = new quantity × Multiplier. For example, with an
								// old quantity of 2, an item of 4 and a new quantity of 3, the
								// multiplier is 2 and the item becomes 6. Afterwards every line of
								// the brand that needs repricing is repriced with tiered
								// promotions.
								oLIM.Quantity = fNewQuantity;
								for (int i = 0; i < oLIM.LineItemCount(); i++)
								{
									clsLineItem oLI = (clsLineItem)oLIM.LineItems[i];
									oLI.Multiplier = oLI.Quantity / fOldQuantity;
									HelperClasses.LineItemMasterHelper.SetLineItemQuantity(oLI, fNewQuantity * oLI.Multiplier, oLIM, AppObject, oQuote);
									HelperClasses.LineItemMasterHelper.SetLineItemExtendedPrices(oLI, AppObject, oQuote);
								}
								ProgrammingPoints.AfterLIMQuantityChange(oQuote, oLIM, AppObject, fOldQuantity);
								if (oQuote.CanContainReturns(oAppConfig.AllowReturnsOnServiceOrders))
								{
									bool bFlag = false;
									foreach (clsLineItem oLI in oLIM.LineItems)
									{
										if (oLI.Quantity < 0)
										{
											bFlag = true;
											break;
										}
									}
									if (bFlag)
										oLIM.ReturnLIM = CommonLibrary.Quotation.ReturnLIMTypes.Return;
									else
										oLIM.ReturnLIM = CommonLibrary.Quotation.ReturnLIMTypes.None;
								}
								LineItemMasterList oLinesToReprice = oQuote.GetLineItemMastersToReprice(oLIM.BrandID);
								HelperClasses.PricingHelper.UpdateMarginWithTieredPromotion(ProgrammingPoints, oQuote, AppObject, UseCustomerListPriceCodes,
									oLinesToReprice, oLIM.BrandID, true);
							}

							if (bApplied)
							{
								this.QuoteIsDirty = true;
								ProgrammingPoints.AfterLIMQuantityChangeAttempt(oQuote, oLIM, AppObject, bApplied);
								Return = true;
							}
						}
					}
				}
			}
			else
			{
				await HostForm.ShowMessageBoxAsync("This line is past LRD so the quantity cannot be changed.", System.Windows.Forms.MessageBoxButtons.OK);
			}
			return new Tuple<bool, clsLineItemMaster>(Return, oLIM);
		}

		/// <summary>
		/// Edits the notes of the line's first item, using the note information gathered when the
		/// options row opened. The item's notes are replaced only when the dialog reports changes.
		/// </summary>
		private async void btnOptionNotes_Click(object sender, RoutedEventArgs e)
		{
			AssessmentRowInfo oRowInfo = GetCurrentOptionsLine();
			clsLineItem oLI = (clsLineItem)oRowInfo.LIM.LineItems[0];
			ucLineItemNotes oLINotes = new ucLineItemNotes(this.HostForm.AppObject, oLI, oLI.LINotes, 
				this.CurrentQuote, oRowInfo.LIM, m_oAvailableNoteInformation, this.IsReadOnly, this.m_oStyles, null);
			await HostForm.RunModalDialogControlAsync(oLINotes);

			RemoveOptionRow();
			if (oLINotes.MadeChanges)
			{
				this.QuoteIsDirty = true;
				oLI.LINotes = oLINotes.NewLINotesData;
			}
		}

		private async void btnOptionDrawing_Click(object sender, RoutedEventArgs e)
		{
			await RunCameraOrDrawingTool(sender, CommonLibrary.QuoteAttachmentType.Canvas);
		}

		private async void btnOptionCamera_Click(object sender, RoutedEventArgs e)
		{
			await RunCameraOrDrawingTool(sender, CommonLibrary.QuoteAttachmentType.Jpeg);
		}

		/// <summary>
		/// Camera and drawing share one dialog and differ only in the attachment type. The options
		/// row is closed first, after its line has been read. The quote is marked dirty when
		/// attachments changed; the grid itself does not change.
		/// </summary>
		private async Task RunCameraOrDrawingTool(object OptionButton, CommonLibrary.QuoteAttachmentType EditType)
		{
			AssessmentRowInfo oRowInfo = GetCurrentOptionsLine();
			RemoveOptionRow();

			ucAssessmentLineImages oAssessmentLines = new ucAssessmentLineImages(this.m_oStyles, this.CurrentQuote, oRowInfo.LIM, this.HostForm.AppObject,
				(Window)this.HostForm, EditType, this.InTouchMode, this.IsReadOnly);
			await HostForm.RunModalDialogControlAsync(oAssessmentLines);

			if (oAssessmentLines.MadeChanges)
			{
				this.QuoteIsDirty = true;
			}
		}

		private async void btnOptionLabor_Click(object sender, RoutedEventArgs e)
		{
			AssessmentRowInfo oRowInfo = GetCurrentOptionsLine();
			this.RemoveOptionRow();

			bool bAttachableProducts = false;
			ChargeList oCharges;
			clsLineItem oLI;
			bool bInitialSingleLine;
			HashSet<int> oBackendCodes = new HashSet<int>();
			// Header mode works on the checked lines. The non-deleted charges of every candidate
			// line's first item are merged, de-duplicated by ChargeID and cloned, and
			// oBackendCodes records the IDs found. With exactly one candidate, that line's item is
			// edited directly. With none or several, a dummy item stands in for all of them.
			if (oRowInfo == null)
			{
				oCharges = new ChargeList();
				int iCandidateCount = 0;
				clsLineItemMaster oCandidateLIM = null;
				foreach (AssessmentRowInfo oInfo in this.GetOptionsRows(oRowInfo))
				{
					if (LineLevelInstallationsControl.IsCandidateLIMForGlobalChangesInstallationForTQForWindowsOS(oInfo.LIM, this.HostForm.AppObject.AppConfig))
					{
						oCandidateLIM = oInfo.LIM;
						iCandidateCount++;
						clsLineItem oCandidateLI = (clsLineItem)oCandidateLIM.LineItems[0];
						if (oCandidateLI.InstallationCharges.HasCharges())
						{
							bAttachableProducts = true;
							foreach (Charge oCharge in oCandidateLI.InstallationCharges)
							{
								if (oCharge.Deleted == false && oBackendCodes.Contains(oCharge.ChargeID) == false)
								{
									oCharges.Add(oCharge.Clone());
									oBackendCodes.Add(oCharge.ChargeID);
								}
							}
						}
					}
				}
				if (iCandidateCount == 1)
				{
					bInitialSingleLine = true;
					oLI = (clsLineItem)oCandidateLIM.LineItems[0];
				}
				else
				{
					bInitialSingleLine = false;
					oLI = LineLevelInstallationsControl.CreateDummyLineItemForGlobalChangesInstallation(CurrentQuote);
				}
			}
			else
			{
				oLI = (clsLineItem)oRowInfo.LIM.LineItems[0];
				oCharges = oLI.InstallationCharges.Clone();
				bInitialSingleLine = true;
				bAttachableProducts = oLI.InstallationCharges.HasCharges();
			}

			ucLineLevelInstallations oConfigureLLI = new ucLineLevelInstallations(this.m_oStyles, oLI, oCharges,
				this.CurrentQuote, (Window)this.HostForm, this.IsReadOnly, bInitialSingleLine, bAttachableProducts);
			await this.HostForm.RunModalDialogControlAsync(oConfigureLLI);

			if (oConfigureLLI.IsAccepted)
			{
				// collect the charges newly applied to all selected lines
				ChargeList clAppliedCharges = new ChargeList();
				// For several lines, the dialog's charges are compared with the IDs collected
				// before. IDs that are still present are dropped from oBackendCodes, and new ones
				// become charges to apply. For example, lines that had {A, B} and a dialog that
				// returns {A, C} give applied {C} and removed {B}.
				if (bInitialSingleLine == false)
				{
					foreach (Charge oCharge in oConfigureLLI.Charges)
					{
						if (oCharge.Deleted == false)
						{
							if (oBackendCodes.Contains(oCharge.ChargeID))
								oBackendCodes.Remove(oCharge.ChargeID);
							else
								clAppliedCharges.Add(oCharge);
						}
					}
				}

				bool AnythingChanged = false;
				foreach (AssessmentRowInfo oInfo in this.GetOptionsRows(oRowInfo))
				{
					clsLineItemMaster oLIM = oInfo.LIM;
					if (LineLevelInstallationsControl.IsCandidateLIMForGlobalChangesInstallationForTQForWindowsOS(oLIM, this.HostForm.AppObject.AppConfig))
					{
						oLI = (clsLineItem)oLIM.LineItems[0];
						bool bLineChanged = false;

						// Each candidate line is handled in one of three ways. Remove-all strips
						// user-added labor and delivery. A single line applies the dialog's
						// selections. Several lines receive the new charges and have the removed
						// IDs marked deleted and dirty. Each changed line is redrawn, and the
						// total is refreshed once at the end.
						if (oConfigureLLI.RemoveAllCharges)
						{
							//remove charges added by the user
							bool bLiLabor = false;
							bool bLiDelivery = false;

							oLI.InstallationCharges.RemoveUserContextCharges(ref bLiLabor, ref bLiDelivery);

							if (bLiLabor | bLiDelivery)
							{
								bLineChanged = true;
								AnythingChanged = true;
							}
						}
						else
						{
							if (bInitialSingleLine)
							{
								bLineChanged = LineLevelInstallationsControl.ApplyLineLevelInstall(oLI, oLIM, this.CurrentQuote,
									this.HostForm.AppObject, oConfigureLLI.GetSelections(), false, out AnythingChanged);
							}
							else
							{
								if (clAppliedCharges.Count > 0)
								{
									LineLevelInstallationsControl.ApplyGlobalLineLevelInstall(oLI, oLIM, this.CurrentQuote,
										this.HostForm.AppObject, clAppliedCharges);
								}
								foreach (Charge oCharge in oLI.InstallationCharges)
								{
									if (oBackendCodes.Contains(oCharge.ChargeID))
									{
										oCharge.Deleted = true;
										oCharge.Dirty = true;
									}
								}

								bLineChanged = true;
								AnythingChanged = true;
							}
						}
						if (bLineChanged)
						{
							this.AddOrUpdateAssessmentLine(oLIM);
						}
					}
				}

				if (AnythingChanged)
				{
					this.QuoteIsDirty = true;
					UpdatePriceTotal();
				}
			}
		}

		/// <summary>
		/// Asks for a copy count, defaulting to "1". The host window's handle is wrapped as a
		/// WinForms owner for the copy helper. The copy runs in count rounds over every selected
		/// line, so 2 lines with a count of 3 make 6 copy calls. Lines created by a copy go through
		/// AddAssessmentLine, which draws only those of the current product. The header binding is
		/// then rebuilt to include their checkboxes.
		/// </summary>
		private async void btnOptionCopy_Click(object sender, RoutedEventArgs e)
		{
			AssessmentRowInfo oRowInfo = GetCurrentOptionsLine();
			List<AssessmentRowInfo> oRows = this.GetOptionsRows(oRowInfo);
			if (oRows.Count > 0)
			{
				ucPromptNumber oPromptNumber = new ucPromptNumber(this.m_oStyles, CenterpointResources.Strings.TQ4WinNumberOfCopiesPrompt, 
					"1", false, false, false);
				await HostForm.RunModalDialogControlAsync(oPromptNumber);
				this.RemoveOptionRow();
				if (oPromptNumber.Number != null)
				{
					int iQty = Convert.ToInt32(oPromptNumber.Number.Value);
					System.Windows.Forms.NativeWindow oParent = new System.Windows.Forms.NativeWindow();
					oParent.AssignHandle(new System.Windows.Interop.WindowInteropHelper((Window)this.HostForm).Handle);
					UpdatePK.EditItemShared oCopy = new UpdatePK.EditItemShared(this.HostForm.AppObject, this.ProgrammingPoints, oParent);
					HelperClasses.EditItemSharedResults oCopyResults = default(HelperClasses.EditItemSharedResults);
					for (int iFor = 0; iFor < iQty; iFor++)
					{
						foreach (AssessmentRowInfo oInfo in oRows)
						{
							Guid CopiedLine = Guid.Empty;
							string sErrMsg = string.Empty;
							DateTime oStart = DateTime.Now;
							bool bResults = oCopy.CopyItem(this.CurrentQuote, oInfo.LIM, false, false, ref CopiedLine, false, -1,
								ref sErrMsg, false, -1, true, out oCopyResults);

							if (oCopyResults.AnyChanges)
							{
								if (bResults && oStart != DateTime.MinValue && AddPerformanceDataStatic.AddPerformanceDataObject != null)
								{
									AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordTimed(oStart, DateTime.Now, TimedInfoOperation.Copy,
										true, ConfiguratorTypes.NoConfigurator, false, oInfo.LIM.BrandID);
								}

								// add the lines created by the copy; AddAssessmentLine determines whether each line belongs here
								foreach (Guid oID in oCopyResults.AddedLines)
								{
									clsLineItemMaster oNewLine = this.CurrentQuote.LineItemMasters.GetLineItemMaster(oID);
									if (oNewLine != null)
										this.AddAssessmentLine(oNewLine, null, this.CurrentProduct, true);
								}
							}
						}
					}
					this.QuoteIsDirty = true;
					this.UpdatePriceTotal();
					this.RegenerateLineBindings();
				}
			}
			// Closes the options row on every path, including when no lines were selected and no
			// prompt was shown.
			this.RemoveOptionRow();
		}
		/// <summary>
		/// Cancels or reactivates according to m_eCurrentCancelType, chosen when the options row
		/// opened. The prompt names the line only when exactly one line is affected. The options
		/// row closes after the answer. Lines the helper marks deleted are removed from the grid,
		/// and the rest are redrawn in place. The first failure shows its message, if there is one,
		/// and stops the remaining lines.
		/// </summary>
		private async void btnOptionCancelOrUncancel_Click(object sender, RoutedEventArgs e)
		{
			AssessmentRowInfo oRowInfo = GetCurrentOptionsLine();
			bool bCancel = (m_eCurrentCancelType == CancelOrUncancelType.CancelLine);
			var oRows = new List<AssessmentRowInfo>();

			GetOptionsRows(oRowInfo);
			foreach (AssessmentRowInfo oRow in GetOptionsRows(oRowInfo))
			{
				oRows.Add(oRow);
			}

			string stringID = null;
			string sPrompt = HelperClasses.LineItemMasterHelper.GetCancelConfirmationPrompt(
				  oRows.Count == 1 ? oRows[0].LIM : null, HostForm.AppObject, bCancel, out stringID);

			System.Windows.Forms.DialogResult Res = await HostForm.ShowMessageBoxAsync(sPrompt, System.Windows.Forms.MessageBoxButtons.OKCancel);
			bool bOkay = Res == System.Windows.Forms.DialogResult.OK;
			RemoveOptionRow();

			if (bOkay)
			{
				foreach (AssessmentRowInfo oInfo in oRows)
				{
					clsLineItemMaster oLIM = oInfo.LIM;
					var oParams = new HelperClasses.SetLineCanceledParams
					{
						Quote = CurrentQuote,
						LIM = oLIM,
						CancelledStatus = bCancel ? CanceledStatus.True : CanceledStatus.False,
						SuppressUI = false,
						HardDeleted = false,
						CustomerCancel = false,
						AppObject = this.HostForm.AppObject,
						ShowCancelFee = ZALDETIA.QuoteManagement.CancelFee.ShowCancelFee,
						CanceledFeeLIM = null,
						SecondMeasure = false,
						ProgrammingPoints = this.ProgrammingPoints
					};

					bool bRes = HelperClasses.LineItemMasterHelper.SetLineCancelledStatus(oParams);

					if (bRes)
					{
						if (oLIM.Deleted)
						{
							RemoveLineFromUI(oInfo);
						}
						else
						{
							// oInfo holds the dataindex
							AddAssessmentLine(oLIM, oInfo.DataRow, this.CurrentProduct, true);
						}
					}
					else
					{
						if (oParams.FailureMessage != null)
						{
							System.Windows.MessageBox.Show(oParams.FailureMessage, stringID);
						}
						break;
					}
				}

				this.AddStarterLineIfAppropriate();
				UpdatePriceTotal();
			}
		}

		/// <summary>
		/// After confirmation, the line's stacked unit configuration is cleared and written back
		/// through UpdateGridAfterConfigureLine, which redraws the line and marks the quote dirty.
		/// If the user declines, the options row stays open.
		/// </summary>
		private async void btnOptionRemoveMull_Click(object sender, RoutedEventArgs e)
		{
			AssessmentRowInfo oRowInfo = GetCurrentOptionsLine();

			System.Windows.Forms.DialogResult Choice =
				await HostForm.ShowMessageBoxAsync(CenterpointResources.Strings.TQ4WinAreYouSureYouWantToDeleteMulledUnitForThisLine, System.Windows.Forms.MessageBoxButtons.OKCancel);

			if (Choice == System.Windows.Forms.DialogResult.OK)
			{
				this.RemoveOptionRow();
				oRowInfo.LIM.TouchQuote.AssessmentStackedUnitConfigurationNative = null;
				this.UpdateGridAfterConfigureLine(oRowInfo.LIM);
				this.UpdatePriceTotal();
			}
		}

		/// <summary>
		/// Hands the line to the mull editor, with no column or row and the mulling flag set. The
		/// options row is not closed here.
		/// </summary>
		private void btnOptionMull_Click(object sender, RoutedEventArgs e)
		{
			AssessmentRowInfo oRowInfo = GetCurrentOptionsLine();
			this.OnInitiateEditMullAssessment(null, oRowInfo.LIM, null, null, true);
		}

		/// <summary>
		/// The confirmation text depends on whether one line or the checked lines are affected, and
		/// the options row closes whichever answer is given. Each line is deleted from the quote,
		/// the quote's line numbers are reset, and the row is removed, which also renumbers the
		/// displayed line numbers.
		/// </summary>
		private async void btnOptionDelete_Click(object sender, RoutedEventArgs e)
		{
			AssessmentRowInfo oRowInfo = GetCurrentOptionsLine();
			List<AssessmentRowInfo> oSelectedRows = this.GetOptionsRows(oRowInfo);
			System.Windows.Forms.DialogResult Choice =
				await HostForm.ShowMessageBoxAsync(oRowInfo == null ? CenterpointResources.Strings.TQ4WinAreYouSureYouWantToDeleteSelectedLines : CenterpointResources.Strings.TQ4WinAreYouSureYouWantToDeleteThisLine, System.Windows.Forms.MessageBoxButtons.OKCancel);
			RemoveOptionRow();
			if (Choice == System.Windows.Forms.DialogResult.OK)
			{
				foreach (AssessmentRowInfo info in oSelectedRows)
				{
					clsLineItemMaster oLIM = info.LIM;
					this.CurrentQuote.DeleteLineItemMaster(oLIM);
					this.CurrentQuote.ResetLineItemMasterNumber();
					RemoveLineFromUI(info);
				}
				this.AddStarterLineIfAppropriate();
				this.UpdatePriceTotal();
			}
		}

		/// <summary>
		/// Removes the row's cells, and its starter message if it has one. The row's checkbox goes
		/// with the checkbox cell it sits in. The row definition is removed and the line is dropped
		/// from the current product's button. Rows and line numbers are then renumbered, the header
		/// checkbox is recomputed, and the host's floating buttons are updated.
		/// </summary>
		private void RemoveLineFromUI(AssessmentRowInfo oRowInfo)
		{
			clsLineItemMaster LIMToRemove = oRowInfo.LIM;

			// remove cells
			if (oRowInfo.ColumnControls != null)
			{
				for (int i = 0; i < oRowInfo.ColumnControls.Length; i++)
				{
					UIElement oControl = oRowInfo.ColumnControls[i];
					if (oControl != null)
						this.assessmentGridData.Children.Remove(oControl);
				}
			}

			// remove starter line
			if (oRowInfo.StartupLineControl != null)
				assessmentGridData.Children.Remove(oRowInfo.StartupLineControl);

			int iIndex = this.assessmentGridData.RowDefinitions.IndexOf(oRowInfo.DataRow);
			this.assessmentGridData.RowDefinitions.Remove(oRowInfo.DataRow);
			m_oProductInfo[this.CurrentProduct].RemoveLine(LIMToRemove);

			this.RenumberRowIndices();
			this.RenumberLineNumberColumns();
			this.RecalculateAllCheckbox();
			this.QuoteIsDirty = true;
			if (MostRecentlyEditedLine == LIMToRemove)
				MostRecentlyEditedLine = null;
			this.HostForm.UpdateFloatingButtons();
		}

		/// <summary>
		/// The line is read before the options row closes. The configuration editor is then reached
		/// through OnInitiateEditConfiguration, with this control as the sender.
		/// </summary>
		private void btnOptionConfigure_Click(object sender, RoutedEventArgs e)
		{
			AssessmentRowInfo oRowInfo = GetCurrentOptionsLine();
			RemoveOptionRow();
			this.OnInitiateEditConfiguration(this, oRowInfo.LIM);
		}

		private void btnOptionDown_Click(object sender, RoutedEventArgs e)
		{
			MoveCurrentOptionsLine(1);
		}

		private void btnOptionUp_Click(object sender, RoutedEventArgs e)
		{
			MoveCurrentOptionsLine(-1);
		}

		/// <summary>
		/// Difference is +1 to move down and -1 to move up; AddOptionRow hides Up and Down at the
		/// ends, so a neighbour exists. The options row is closed first so the neighbouring index
		/// is a line row. The two rows swap their AssessmentRowInfo rather than their
		/// RowDefinitions. Redrawing both lines then moves each one's reused cells to its new
		/// Grid.Row. The options row reopens on the moved line.
		/// </summary>
		private void MoveCurrentOptionsLine(int Difference)
		{
			AssessmentRowInfo oRowInfo = GetCurrentOptionsLine();
			this.RemoveOptionRow();
			bool bIsDown = Difference == 1;
			int iRowIndex = this.assessmentGridData.RowDefinitions.IndexOf(oRowInfo.DataRow);
			int iOtherRowIndex = iRowIndex + Difference;

			// swap the row information of the two rows
			AssessmentRowInfo oOtherRowInfo = (AssessmentRowInfo)this.assessmentGridData.RowDefinitions[iOtherRowIndex].Tag;

			AssessmentRowInfo oTopInfo; //first if bIsDown, else second
			AssessmentRowInfo oBottomInfo; //second if bIsDown, else first
			if (bIsDown)
			{
				oTopInfo = oRowInfo;
				oBottomInfo = oOtherRowInfo;
			}
			else
			{
				oTopInfo = oOtherRowInfo;
				oBottomInfo = oRowInfo;
			}

			RowDefinition oTopRow = oTopInfo.DataRow;
			RowDefinition oBottomRow = oBottomInfo.DataRow;
			oTopRow.Tag = oBottomInfo;
			oBottomRow.Tag = oTopInfo;
			oBottomInfo.DataRow = oTopRow;
			oTopInfo.DataRow = oBottomRow;

			// get line item master indices
			int iIndexForSelected = this.CurrentQuote.FindLineItemMasterIndex(oRowInfo.LIM);
			int iIndexForOtherLIM = this.CurrentQuote.FindLineItemMasterIndex(oOtherRowInfo.LIM);

			// The target quote index is taken from the neighbour's position, because the grid
			// shows only one product's lines and quote neighbours need not be adjacent. Moving
			// down targets the neighbour's index + 1, so a line passing a neighbour at index 3 is
			// moved to 4. Moving up targets the neighbour's index.
			int iNewIndex;
			if (bIsDown)
			{
				iNewIndex = iIndexForOtherLIM + 1;
			}
			else
			{
				iNewIndex = iIndexForOtherLIM;
			}

			this.CurrentQuote.MoveLineItemMaster(oRowInfo.LIM, iNewIndex);

			this.AddOrUpdateAssessmentLine(oRowInfo.LIM);
			this.AddOrUpdateAssessmentLine(oOtherRowInfo.LIM);
			this.AddOptionRow(oRowInfo);
		}

		/// <summary>
		/// On the first call, every option button is styled and the images used only by options are
		/// built. Any open options row is closed before the new one opens. Header mode (RowInfo
		/// null) hides single-line options, derives labor and cancel from the checked lines, and
		/// uses the header's options row. Line mode sets each option's visibility for that line and
		/// inserts m_oOptionsRowForLine right after the line's row.
		/// </summary>
		private void AddOptionRow(AssessmentRowInfo RowInfo)
		{
			Grid oParent;
			RowDefinition oOptionsRowControls;

			// first set the general UI stuff
			if (!m_OptionButtonsInitialized)
			{
				this.SetOptionButtonStyles(this.btnOptionArrow);
				this.SetOptionButtonStyles(this.btnOptionQuantity);
				this.SetOptionButtonStyles(this.btnOptionNotes);
				this.SetOptionButtonStyles(this.btnOptionCamera);
				this.SetOptionButtonStyles(this.btnOptionDrawing);
				this.SetOptionButtonStyles(this.btnOptionLabor);
				this.SetOptionButtonStyles(this.btnOptionCopy);
				this.SetOptionButtonStyles(this.btnOptionMull);
				this.SetOptionButtonStyles(this.btnOptionRemoveMull);
				this.SetOptionButtonStyles(this.btnOptionCancelOrUncancel);
				this.SetOptionButtonStyles(this.btnOptionDelete);
				this.SetOptionButtonStyles(this.btnOptionConfigure);
				this.SetOptionButtonStyles(this.btnOptionDown);
				this.SetOptionButtonStyles(this.btnOptionUp);

				// images used by these options cards
				var productIconAssemblyName = this.GetType().Assembly.GetName().Name;
				m_oCancelImage = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon(
					"pack://application:,,,/" + productIconAssemblyName + ";Component/TouchQuoteForWindowsOS/resources/TouchQuoteCancel.png", OptionsRowIconColor);
				m_oUncancelImage = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon(
					"pack://application:,,,/" + productIconAssemblyName + ";Component/TouchQuoteForWindowsOS/resources/TouchQuoteUncancel.png", OptionsRowIconColor);
				m_oNotesImage = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon(
					"pack://application:,,,/GeneralUI;Component/resources/Notes.png", OptionsRowIconColor);
				m_oNoNotesImage = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon(
					"pack://application:,,,/GeneralUI;Component/resources/NoNotes.png", OptionsRowIconColor);
				m_oMullImage = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon(
					"pack://application:,,,/" + productIconAssemblyName + ";Component/TouchQuoteForWindowsOS/resources/TouchQuoteMullUnitIcon.png", this.OptionsRowIconColor);
				m_oMullPresentImage = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon(
					"pack://application:,,,/" + productIconAssemblyName + ";Component/TouchQuoteForWindowsOS/resources/TouchQuoteMullUnitRemoveIcon.png", this.OptionsRowIconColor);

				m_OptionButtonsInitialized = true;
			}
			if (m_oCurrentOptionsLine != null)
				RemoveOptionRow();
			bool AllRowsSelected = RowInfo == null;

			// set up specific buttons to singles and multiple
			if (RowInfo == null)
			{
				this.btnOptionQuantity.Visibility = Visibility.Collapsed;
				this.btnOptionNotes.Visibility = Visibility.Collapsed;
				this.btnOptionCamera.Visibility = Visibility.Collapsed;
				this.btnOptionDrawing.Visibility = Visibility.Collapsed;
				this.btnOptionConfigure.Visibility = Visibility.Collapsed;
				this.btnOptionMull.Visibility = Visibility.Collapsed;
				this.btnOptionRemoveMull.Visibility = Visibility.Collapsed;
				this.btnOptionUp.Visibility = Visibility.Collapsed;
				this.btnOptionDown.Visibility = Visibility.Collapsed;
				// these are the only things that are line-dependent, and they do what they need to about the "all lines" button
				this.RecomputeLineDependentHeaderOptions();
				oParent = this.assessmentGrid;
				oOptionsRowControls = this.rowGridHeaderOptions;
			}
			else
			{
				clsLineItemMaster oLIM = RowInfo.LIM;
				this.btnOptionQuantity.Visibility = Visibility.Visible;


				bool bDisplayNotesButton = false;
				List<NoteRuntimeInformation> oNotes = null;
				if (oLIM.LineItems.Count != 0)
					AProgrammingPoints.GetLineItemNotesForDisplay(this.ProgrammingPoints,
					this.HostForm.AppObject, this.CurrentQuote, (clsLineItem)oLIM.LineItems[0], true, out oNotes, out bDisplayNotesButton);
				m_oAvailableNoteInformation = oNotes;

				this.btnOptionNotes.Visibility = (bDisplayNotesButton ? Visibility.Visible : Visibility.Collapsed);
				this.btnOptionNotes.ImageSource = (oLIM.LineItems.Count == 0 || string.IsNullOrEmpty(((clsLineItem)oLIM.LineItems[0]).LINotes) == true
					? m_oNoNotesImage : m_oNotesImage);
				// The labor option needs line-level installation enabled and a line that is a
				// candidate for installation changes. Configure and Mull are hidden by security
				// rights, and Mull also requires real catalogs.
				this.btnOptionLabor.Visibility = this.HostForm.AppObject.AppConfig.UseLineLevelInstallation &&
					LineLevelInstallationsControl.IsCandidateLIMForGlobalChangesInstallationForTQForWindowsOS(oLIM, this.HostForm.AppObject.AppConfig) ?
					Visibility.Visible : Visibility.Collapsed;
				this.btnOptionCamera.Visibility = Visibility.Visible;
				this.btnOptionDrawing.Visibility = Visibility.Visible;

				if (this.HostForm.AppObject.User.ValidateSecurity("HideTouchQuoteForWindowsConfigureButton") == false)
					this.btnOptionConfigure.Visibility = Visibility.Visible;
				else
					this.btnOptionConfigure.Visibility = Visibility.Collapsed;

				if (this.HostForm.AppObject.User.ValidateSecurity("HideTouchQuoteForWindowsMullButton") == false
					&& this.HostForm.AppObject.AppConfig.TouchQuoteUsesRealCatalogs)
				{
					this.btnOptionMull.Visibility = Visibility.Visible;
				}
				else
				{
					this.btnOptionMull.Visibility = Visibility.Collapsed;
				}
				this.m_eCurrentCancelType = CanCancelOrUncancelLine(RowInfo.LIM);
				btnOptionCancelOrUncancel.Visibility = !this.IsReadOnly && (m_eCurrentCancelType == CancelOrUncancelType.CancelLine
					|| m_eCurrentCancelType == CancelOrUncancelType.UncancelLine) ? Visibility.Visible : Visibility.Collapsed;
				this.UpdateCancelOrUncancelButton();

				UpdateMullButton(oLIM);

				this.btnOptionCopy.Visibility = this.IsReadOnly ? Visibility.Collapsed : Visibility.Visible;
				this.btnOptionDelete.Visibility = this.IsReadOnly ? Visibility.Collapsed : Visibility.Visible;
				if (this.HostForm.ApplicationContext == TouchQuoteAssessmentsContext.ClosedQuote)
				{
					this.btnOptionCopy.Visibility = Visibility.Collapsed;
				}
				// Reordering is allowed only in the New and ClosedQuote contexts, and only when
				// the grid is not read-only.
				bool canEditOrder = this.IsReadOnly == false && (this.HostForm.ApplicationContext == TouchQuoteAssessmentsContext.New
					|| this.HostForm.ApplicationContext == TouchQuoteAssessmentsContext.ClosedQuote);
				int iIndex = this.assessmentGridData.RowDefinitions.IndexOf(RowInfo.DataRow);
				// Down is hidden when the next index is the filler's, and Up when the line is at
				// index 0. For example, rows [L1, L2, filler] hide Down for L2 because 1 + 1 == 3
				// - 1. The count is read before the options row is inserted.
				this.btnOptionDown.Visibility = canEditOrder && iIndex + 1 != assessmentGridData.RowDefinitions.Count - 1 ? Visibility.Visible : Visibility.Collapsed;
				this.btnOptionUp.Visibility = canEditOrder && iIndex != 0 ? Visibility.Visible : Visibility.Collapsed;

				oParent = this.assessmentGridData;
				oOptionsRowControls = this.m_oOptionsRowForLine;
				this.assessmentGridData.RowDefinitions.Insert(this.assessmentGridData.RowDefinitions.IndexOf(RowInfo.DataRow) + 1, oOptionsRowControls);
			}
			m_oCurrentOptionsLine = oOptionsRowControls;
			m_oCurrentOptionsLine.Tag = RowInfo;
			AddOptionsRowControls(oParent);

			// Header option controls go into row 1 of the header grid. Line option controls are
			// placed by RenumberRowIndices, which finds the inserted options row by its repeated
			// Tag.
			if (AllRowsSelected)
			{
				Grid.SetRow(this.rectOptionRow, 1);
				Grid.SetRow(this.btnOptionArrow, 1);
				Grid.SetRow(this.spHeaderOptions, 1);
			}
			else
				RenumberRowIndices();
		}

		/// <summary>
		/// The cancel type is shared by all checked lines. The first line sets it, and any
		/// different type changes it to None and stops the scan. For example, CancelLine,
		/// CancelLine, UncancelLine gives None, and the button is hidden. Labor visibility is
		/// assigned inside the loop, so it changes only when at least one line is checked. Lines
		/// after the stop are not examined for labor.
		/// </summary>
		private void RecomputeLineDependentHeaderOptions()
		{
			bool bShowInstallationClicks = this.HostForm.AppObject.AppConfig.UseLineLevelInstallation && !this.IsReadOnly;
			bool AlreadyFoundAttachableProduct = false;
			CancelOrUncancelType CancelType = CancelOrUncancelType.None;
			bool bFirstLine = true;
			foreach (AssessmentRowInfo oInfo in GetOptionsRows(null))
			{
				clsLineItemMaster oLIM = oInfo.LIM;
				CancelOrUncancelType ThisLIM = CanCancelOrUncancelLine(oLIM);
				if (bFirstLine)
				{
					CancelType = ThisLIM;
					bFirstLine = false;
				}
				else if (CancelType != ThisLIM)
				{
					CancelType = CancelOrUncancelType.None;

					// can exit loop: always changed to None which can't be cancelled or uncancelled
					break;
				}
				if (bShowInstallationClicks)
				{
					if (AlreadyFoundAttachableProduct == false)
					{
						AlreadyFoundAttachableProduct = LineLevelInstallationsControl.IsCandidateLIMForGlobalChangesInstallationForTQForWindowsOS(oLIM, this.HostForm.AppObject.AppConfig);
					}
				}
				this.btnOptionLabor.Visibility = bShowInstallationClicks && AlreadyFoundAttachableProduct ?
					Visibility.Visible : Visibility.Collapsed;
			}
			m_eCurrentCancelType = CancelType;
			// The cancel option appears only for CancelLine or UncancelLine. None and CancelFee
			// hide it.
			this.btnOptionCancelOrUncancel.Visibility = (this.IsReadOnly == false && CancelType != CancelOrUncancelType.None
					&& CancelType != CancelOrUncancelType.CancelFee ? Visibility.Visible : Visibility.Collapsed);
			this.UpdateCancelOrUncancelButton();
		}

		/// <summary>
		/// A line without a stacked unit configuration shows the Mull text and hides Remove Mull. A
		/// line that has one shows the Details text and offers Remove Mull. Both icons are set
		/// here, because SetOptionButtonStyles gives these buttons none.
		/// </summary>
		private void UpdateMullButton(clsLineItemMaster oLIM)
		{
			string sButtonText;
			if (oLIM.TouchQuote.HasAssessmentStackedUnitConfiguration() == false)
			{
				sButtonText = CenterpointResources.Strings.Mull;
				btnOptionRemoveMull.Visibility = Visibility.Collapsed;
			}
			else
			{
				sButtonText = CenterpointResources.Strings.Details;
				btnOptionRemoveMull.Visibility = Visibility.Visible;
			}
			btnOptionMull.ButtonText = sButtonText;
            btnOptionMull.ImageSource = m_oMullImage;
            btnOptionRemoveMull.ImageSource = m_oMullPresentImage;
        }

		/// <summary>
		/// CancelLine shows the inactivate text and cancel icon. Every other type shows the
		/// activate text and uncancel icon, though the button is visible only for CancelLine and
		/// UncancelLine.
		/// </summary>
		private void UpdateCancelOrUncancelButton()
		{
			string sButtonText;
			ImageSource oImageSource;
			if (this.m_eCurrentCancelType == CancelOrUncancelType.CancelLine)
			{
				sButtonText = CenterpointResources.Strings.TQ4WinInactivate;
				oImageSource = this.m_oCancelImage;
			}
			else
			{
				sButtonText = CenterpointResources.Strings.TQ4WinActivate;
				oImageSource = this.m_oUncancelImage;
			}

			btnOptionCancelOrUncancel.ButtonText = sButtonText;
			btnOptionCancelOrUncancel.ImageSource = oImageSource;
		}

		/// <summary>
		/// True only when the line has at least one item and every item is cancelled. A null line
		/// or one with no items counts as not cancelled. For example, two items with one True and
		/// one False give false.
		/// </summary>
		private bool LineIsCanceled(clsLineItemMaster oLIM)
		{
			bool bRes = false;
			if (oLIM != null && oLIM.LineItems.Count > 0)
			{
				bRes = true;
				foreach (clsLineItem oItem in oLIM.LineItems)
					if (oItem.Canceled != CanceledStatus.True)
						bRes = false;
			}
			return bRes;
		}

		/// <summary>
		/// Only lines with no dealer vendor, or vendor ID 0, can change state here. Canceled and
		/// IsVendorPO give None. Uncanceled gives CancelFee when a cancel fee applies and
		/// CancelLine otherwise. CanceledByUnit gives UncancelLine. Any other answer gives None.
		/// </summary>
		private CancelOrUncancelType CanCancelOrUncancelLine(clsLineItemMaster oLIM)
		{
			CancelOrUncancelType eRes = CancelOrUncancelType.None;
			if (oLIM.DealerVendor == null || oLIM.DealerVendor.VendorID == 0)
			{
				CommonLibrary.Quotation.CanLineBeCanceled oCheck = HelperClasses.LineItemMasterHelper.LineCanBeCanceled(HostForm.AppObject, this.CurrentQuote, oLIM, IsReadOnly, this.ProgrammingPoints);

				if (oCheck == CommonLibrary.Quotation.CanLineBeCanceled.Canceled || oCheck == CommonLibrary.Quotation.CanLineBeCanceled.IsVendorPO)
				{
					eRes = CancelOrUncancelType.None;
				}
				else if (oCheck == CommonLibrary.Quotation.CanLineBeCanceled.Uncanceled)
				{
					if (HelperClasses.LineItemMasterHelper.UseCancelFee(oLIM, HostForm.AppObject))
					{
						eRes = CancelOrUncancelType.CancelFee;
					}
					else
					{
						eRes = CancelOrUncancelType.CancelLine;
					}
				}
				else if (oCheck == CommonLibrary.Quotation.CanLineBeCanceled.CanceledByUnit)
				{
					eRes = CancelOrUncancelType.UncancelLine;
				}
			}
			return eRes;
		}
		/// <summary>
		/// Does nothing if no options row is open. Otherwise the shared option controls are removed
		/// from whichever grid holds them. A line options row is also taken out of the data rows,
		/// and the remaining rows are renumbered. The Tag is cleared so the reused row carries no
		/// stale line.
		/// </summary>
		private void RemoveOptionRow()
		{
			if (m_oCurrentOptionsLine != null)
			{
				bool HeaderOptions = m_oCurrentOptionsLine == rowGridHeaderOptions;
				RemoveOptionsRowControls(HeaderOptions ? this.assessmentGrid : this.assessmentGridData);
				if (HeaderOptions == false)
				{
					this.assessmentGridData.RowDefinitions.Remove(this.m_oOptionsRowForLine);
					RenumberRowIndices();
				}
				m_oCurrentOptionsLine.Tag = null;
				this.m_oCurrentOptionsLine = null;
			}
		}
		/// <summary>
		/// The same three controls are moved between the header and data grids each time options
		/// open. BringIntoView scrolls the newly opened options into sight.
		/// </summary>
		private void AddOptionsRowControls(Grid Parent)
		{
			Parent.Children.Add(this.rectOptionRow);
			Parent.Children.Add(this.btnOptionArrow);
			Parent.Children.Add(this.spHeaderOptions);
			this.rectOptionRow.BringIntoView();
		}

		private void RemoveOptionsRowControls(Grid Parent)
		{
			Parent.Children.Remove(this.rectOptionRow);
			Parent.Children.Remove(this.btnOptionArrow);
			Parent.Children.Remove(this.spHeaderOptions);
		}

		/// <summary>
		/// The style key is "Option" plus the button's type name. Fixed icons are built here.
		/// CancelOrUncancel, Notes and Mull have explicit empty cases, and RemoveMull has no case
		/// at all, so all four get their icons later, in UpdateCancelOrUncancelButton, AddOptionRow
		/// and UpdateMullButton.
		/// </summary>
		internal void SetOptionButtonStyles(OptionButton Button)
		{
			OptionButtonType eButtonType = (OptionButtonType)Button.Tag;
			Button.Style = UIHelper.GetStyle(StyleTarget.Button, "Option" + eButtonType.ToString(), this.m_oStyles);
			Button.TextStyle = UIHelper.GetStyle(StyleTarget.TextBlock, "Option", this.m_oStyles);
			Button.ImageStyle = UIHelper.GetStyle(StyleTarget.Image, "Option", this.m_oStyles);

			var sIconUriName = string.Empty;
			switch (eButtonType)
			{
				case OptionButtonType.Arrow:
					sIconUriName = "TouchQuoteSubArrow.png";
					break;
				case OptionButtonType.Camera:
					sIconUriName = "TouchQuoteCamera.png";
					break;
				case OptionButtonType.Configure:
					sIconUriName = "TouchQuoteConfiguration.png";
					break;
				case OptionButtonType.Copy:
					sIconUriName = "TouchQuoteCopy.png";
					break;
				case OptionButtonType.Delete:
					sIconUriName = "TouchQuoteTrash.png";
					break;
				case OptionButtonType.Drawing:
					sIconUriName = "TouchQuoteDrawing.png";
					break;
				case OptionButtonType.Labor:
					sIconUriName = "TouchQuoteLabor.png";
					break;
				case OptionButtonType.Quantity:
					sIconUriName = "TouchQuoteQuantity.png";
					break;
				case OptionButtonType.Down:
					sIconUriName = "TouchQuoteDown.png";
					break;
				case OptionButtonType.Up:
					sIconUriName = "TouchQuoteUp.png";
					break;
				case OptionButtonType.CancelOrUncancel:
				case OptionButtonType.Notes:
                case OptionButtonType.Mull:
                        break;
			}
			if (string.IsNullOrEmpty(sIconUriName) == false)
			{
				var oAssemblyName = this.GetType().Assembly.GetName().Name;
				Button.ImageSource = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon(
					string.Format("pack://application:,,,/{0};Component/TouchQuoteForWindowsOS/resources/{1}", oAssemblyName, sIconUriName), this.OptionsRowIconColor);
			}
		}

		/// <summary>
		/// Closes the open options row when a press lands outside it. The search walks up the
		/// visual tree from the original source. Reaching one of the option controls keeps the row
		/// open. Reaching a cell button keeps it only for the checkbox and line-number columns,
		/// whose own click handlers manage the row. Any other path, including product cells, closes
		/// it.
		/// </summary>
		internal void ProcessPreviewMouseDown(object sender, MouseButtonEventArgs e)
		{
			if (this.IsDisplaying && m_oCurrentOptionsLine != null)
			{
				bool bMouseDownIsOutside = true;
				DependencyObject oElem = e.OriginalSource as DependencyObject;
				while (oElem != null)
				{
					if (oElem == rectOptionRow || oElem == btnOptionArrow || oElem == spHeaderOptions)
					{
						bMouseDownIsOutside = false;
						break;
					}
					if (oElem is GridCellButton)
					{
						var iColumn = Grid.GetColumn((GridCellButton)oElem);
						if (iColumn == COL_INDEX_CHECKBOX || iColumn == COL_INDEX_LINENUMBER)
							bMouseDownIsOutside = false;
						break;
					}
					oElem = VisualTreeHelper.GetParent(oElem);
				}
				if (bMouseDownIsOutside)
				{
					RemoveOptionRow();
				}
			}
		}

		/// <summary>
		/// CancelFee is kept apart from CancelLine so the cancel option can be hidden for lines
		/// that would need a fee.
		/// </summary>
		private enum CancelOrUncancelType { None, CancelLine, UncancelLine, CancelFee }
		/// <summary>
		/// Set by the first AddOptionRow once option buttons are styled and option images are
		/// built, so that work runs only once.
		/// </summary>
		private bool m_OptionButtonsInitialized;
	}
}
