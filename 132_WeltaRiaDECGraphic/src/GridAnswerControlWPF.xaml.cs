using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for GridAnswerControlWPF.xaml
    /// </summary>
    public partial class GridAnswerControlWPF : BaseAnswerControlWPF
    {
        bool m_bSelected = false;
        AnswerBorder m_oWidthHeader;
        AnswerBorder m_oHeightHeader;
        /// <summary>
        /// Assigning this marker as the tooltip lets shared tooltip handling tell an unset tooltip
        /// from real text.
        /// </summary>
        private const string NO_TOOLTIP_SENTINEL_VALUE = "!@#$NOTOOLTIP!@#$";
        private AnswerTag m_oAnswerTag;

        #region Styles for sub answer control
        Style WindowAnswerImageStyle { get; set; }
        Style WindowAnswerImageBorderStyle { get; set; }
        #endregion

        private AnswerGridDimensionTypes DimensionType { get; set; }

        /// <summary>
        /// dimensionType is taken but not stored by this constructor; headers stay null, so
        /// SetFocus would throw on this instance.
        /// </summary>
        public GridAnswerControlWPF(AnswerGridDimensionTypes dimensionType)
        {
            InitializeComponent();
            this.HorizontalAlignment = HorizontalAlignment.Center;
            this.VerticalAlignment = VerticalAlignment.Center;

            //  From the Introduction to WPF Tooltips:
            //  "Like other WPF controls, the TooltipService class also provides 
            //  Initial-, Show-, and Between- Show properties. Unlike other controls, 
            //  these properties can also be negative, which allows you to show or hide 
            //  the tooltip even before the mouse enters the control, although only when 
            //  other tooltips are already showing."
            //
            //http://www.informit.com/articles/article.aspx?p=461815&seqNum=4

            //  This results in tooltips that display with a 500ms delay (unless a tooltip
            //  for another UI element has been displayed already in which no delay is 
            //  encountered).  This setting happens to be appropriate for our tooltip 
            //  requirement except in the cases where we wish to suppress the tooltip such
            //  as in the display of the GridAnswerControl in these cases we display the
            //  tooltips.
            this.ToolTip = NO_TOOLTIP_SENTINEL_VALUE;
        }

        public GridAnswerControlWPF(AnswerGridDimensionTypes dimensionType, AnswerGridCell cell, AnswerBorder widthHeader, AnswerBorder heightHeader)
        {
            InitializeComponent();

            // The converter reads vector images from the first merged dictionary declared in the
            // XAML; that dictionary must stay at index 0.
            ImageNameConverter vectorImageConverter = new ImageNameConverter();
            vectorImageConverter.ResourceDictionary = this.Resources.MergedDictionaries[0];
            this.Resources.Add("ImageNameConverter", vectorImageConverter);

            //  From the Introduction to WPF Tooltips:
            //  "Like other WPF controls, the TooltipService class also provides 
            //  Initial-, Show-, and Between- Show properties. Unlike other controls, 
            //  these properties can also be negative, which allows you to show or hide 
            //  the tooltip even before the mouse enters the control, although only when 
            //  other tooltips are already showing."
            //
            //http://www.informit.com/articles/article.aspx?p=461815&seqNum=4

            //  This results in tooltips that display with a 500ms delay (unless a tooltip
            //  for another UI element has been displayed already in which no delay is 
            //  encountered).  This setting happens to be appropriate for our tooltip 
            //  requirement except in the cases where we wish to suppress the tooltip such
            //  as in the display of the GridAnswerControl in these cases we display the
            //  tooltips.
            this.ToolTip = NO_TOOLTIP_SENTINEL_VALUE;

            // The header borders are held so focus state and focus move with this cell to its row
            // and column headers.
            this.GridAnswerContent.Content = cell;
            m_oWidthHeader = widthHeader;
            m_oHeightHeader = heightHeader;
        }

        /// <summary>
        /// Set the answer tag and the tool tip for the grid answer
        /// </summary>
        public override AnswerTag AnswerTag
        {
            get { return m_oAnswerTag; }
            set
            {
                m_oAnswerTag = value;
                // value must not be null; the setter reads AnswerText right away.
                this.AnswerTextForAutoComplete = value.AnswerText;
                string sAnswerTagToolTipText = null;
                // When AdditionalInfo has text the tooltip is cleared to null, which replaces the
                // marker set in the constructor.
                if (value.AdditionalInfo != null && value.AdditionalInfo.Trim().Length > 0)
                {
                    sAnswerTagToolTipText = null;
                }
                //the tooltip is set to the answer text even ExpresionText
                //exists; ExpressionText exists only when the answer text needs
                //to be localized.  In this context, I believe that the tooltip is
                //still supposed to be the answer text.
                else if (value.AnswerText != null && value.AnswerText.Trim().Length > 0)
                {
                    sAnswerTagToolTipText = value.AnswerText.Trim();
                }

                // With no AdditionalInfo and blank AnswerText the tooltip also ends up null.
                this.ToolTip = sAnswerTagToolTipText;
            }
        }

        /// <summary>
        /// Gets or sets the is selected property of the text answer control
        /// </summary>
        public override bool Selected
        {
            get
            {
                return m_bSelected;
            }

            set
            {
                this.brdAnswer.IsAnswerSelected = value;
                m_bSelected = value;
            }
        }

        /// <summary>
        /// Sets the image to binded to image control
        /// </summary>
        /// <param name="NewImage"></param>
        /// <param name="ForInfoLinkImage"></param>
        public override void SetImage(BitmapImage NewImage, bool ForInfoLinkImage)
        {
            // Calls for the non-info image are ignored; this control shows only the info link
            // through this method.
            if (ForInfoLinkImage)
            {
                this.imgInfoLink.Visibility = System.Windows.Visibility.Visible;
                imgInfoLink.Source = NewImage;
            }
        }

        /// <summary>
        /// Sets the image for the Left overlay image
        /// </summary>
        /// <param name="image"></param>
        public void SetLeftEmblemImage(BitmapImage image)
        {
            this.imgLeftEmblem.Visibility = System.Windows.Visibility.Visible;
            this.imgLeftEmblem.Source = image;
        }

        /// <summary>
        /// Sets the image for the Right overlay image
        /// </summary>
        /// <param name="image"></param>
        public void SetRightEmblemImage(BitmapImage image)
        {
            this.imgRightEmblem.Visibility = System.Windows.Visibility.Visible;
            this.imgRightEmblem.Source = image;
        }

        /// <summary>
        /// Children are cleared but old row and column definitions are kept, so calling this twice
        /// keeps adding rows and columns; it expects one call per control.
        /// </summary>
        public void BuildGridForWindows(double width, double height, WindowList windows)
        {
            this.gridAnswer.Children.Clear();

            if (windows.Count > 0)
            {
                System.Windows.Controls.RowDefinition rowDef;
                rowDef = new System.Windows.Controls.RowDefinition();
                rowDef.Height = new GridLength(height, GridUnitType.Pixel);
                this.gridAnswer.RowDefinitions.Add(rowDef);

                // Width is split evenly, e.g. 300 px over 3 windows gives three 100 px columns in
                // a single row of the given height.
                double colunmWidth = width / windows.Count;
                for (int i = 0; i < windows.Count; i++)
                {
                    AWindow window = windows[i];
                    System.Windows.Controls.ColumnDefinition columnDef;
                    columnDef = new System.Windows.Controls.ColumnDefinition();
                    columnDef.Width = new GridLength(colunmWidth, GridUnitType.Pixel);
                    this.gridAnswer.ColumnDefinitions.Add(columnDef);

                    WindowAnswerImage windowAnswerImage = new WindowAnswerImage();
                    // Styles come from SetStyles; if that has not run yet the window images are
                    // built unstyled.
                    windowAnswerImage.Style = this.WindowAnswerImageStyle;
                    windowAnswerImage.ProductType = window.ProductType;
                    windowAnswerImage.BaseProductType = window.BaseProductType;
                    windowAnswerImage.Shape = window.Shape;
                    windowAnswerImage.ProductConfiguration = window.ProductConfiguration;
                    windowAnswerImage.SeriesName = window.SeriesName;
                    Border windowAnswerImageBorder = new Border();
                    windowAnswerImageBorder.Style = this.WindowAnswerImageBorderStyle;
                    windowAnswerImageBorder.Child = windowAnswerImage;
                    this.gridAnswer.Children.Add(windowAnswerImageBorder);
                    Grid.SetRow(windowAnswerImageBorder, 0);
                    Grid.SetColumn(windowAnswerImageBorder, i);
                }
            }
        }

        public override void DisplayAsPressed()
        {
            brdAnswer.IsAnswerPressed = true;
        }

        public override void DisplayAsUnpressed()
        {
            brdAnswer.IsAnswerPressed = false;
        }

        /// <summary>
        /// Displays the control as focused.
        /// </summary>
        public override void DisplayAsFocused()
        {
            // The headers mirror this cell's focus so the matching row and column light up
            // together.
            brdAnswer.IsAnswerFocused = true;
            if (m_oWidthHeader != null)
                m_oWidthHeader.IsAnswerFocused = true;
            if (m_oHeightHeader != null)
                m_oHeightHeader.IsAnswerFocused = true;
        }

        /// <summary>
        /// Displays the control as unfocused.
        /// </summary>
        public override void DisplayAsUnfocused()
        {
            brdAnswer.IsAnswerFocused = false;
            if (m_oWidthHeader != null)
                m_oWidthHeader.IsAnswerFocused = false;
            if (m_oHeightHeader != null)
                m_oHeightHeader.IsAnswerFocused = false;
        }

        /// <summary>
        /// Sets the focus on control.
        /// </summary>
        public override void SetFocus()
        {
            // Each Focus call moves keyboard focus, so the last one that succeeds, the height
            // header, ends up holding it.
            brdAnswer.Focus();
            m_oWidthHeader.Focus();
            m_oHeightHeader.Focus();
        }

        /// <summary>
        /// Sets styles for the control elements 
        /// </summary>
        /// <param name="Styles"></param>
        public override void SetStyles(ResourceDictionary Styles)
        {
            this.Style = UIHelper.GetStyle(StyleTarget.UserControl, "GridAnswer", Styles);
            brdAnswer.Style = UIHelper.GetStyle(StyleTarget.Border, "AnswerControl", Styles);
            gridAnswer.Style = UIHelper.GetStyle(StyleTarget.Grid, "AnswerControl", Styles);

            this.WindowAnswerImageStyle = UIHelper.GetStyle(StyleTarget.HeaderImage, "WindowAnswer", Styles);
            this.WindowAnswerImageBorderStyle = UIHelper.GetStyle(StyleTarget.Border, "WindowAnswerImage", Styles);
        }

        /// <summary>
        /// Checked only while the info image is shown, so a hidden image never counts as hovered.
        /// </summary>
        public override bool IsMouseOverInfoLinkImage()
        {
            return ((this.imgInfoLink.Visibility == Visibility.Visible) && (imgInfoLink.IsMouseDirectlyOver));
        }

        /// <summary>
        /// Returns width and height size of the passed string
        /// </summary>
        /// <param name="displayText"></param>
        /// <returns></returns>
        public Size GetTextSize(string displayText)
        {
            Size size;

            try
            {
                FormattedText formattedText = new FormattedText(
                                displayText,
                                System.Globalization.CultureInfo.CurrentCulture,
                                System.Windows.FlowDirection.LeftToRight,
                                new Typeface(this.FontFamily, this.FontStyle, this.FontWeight, this.FontStretch),
                                this.FontSize,
                                Brushes.Black);
                size = new Size(formattedText.Width, formattedText.Height);
            }
            catch
            {
                size = new Size(0, 0);
            }

            return size;
        }
    }
}
