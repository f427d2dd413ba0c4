/*
 * A WPF user control that shows one answer choice with a title, a description, a price, two images
 * and an optional publish-version label. Most properties pass straight through to named elements
 * from the XAML, so reading one returns what is currently shown. The constructor builds the XAML
 * tree and then adds the publish-version text block in code. Pressed, focused and selected looks
 * are pushed onto several child elements through their IsAnswerPressed, IsAnswerFocused and
 * IsAnswerSelected flags. SetStyles assigns named styles from a caller-supplied dictionary, and
 * clicking the compare hyperlink opens a comparison window built from the stored icon and path.
 */
using System.Diagnostics.CodeAnalysis;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for AdvancedAnswerControlWPF.xaml
    /// </summary>
    public partial class AdvancedAnswerControlWPF : UserControl
    { 
		#region Members

        /// <summary>
        /// Icon passed to the constructor and handed on to each comparison window opened from the
        /// hyperlink.
        /// </summary>
        ImageSource m_oIcon;
        /// <summary>
        /// Path given to the comparison window; it starts empty rather than null.
        /// </summary>
        private string m_sCompareImagePath = "";
        private double m_dImageSizePrivate;
        /// <summary>
        /// Built in code by InitializePublishVersion rather than declared in XAML, so
        /// PublishVersion and PublishVersionRowVisibility only work after the constructor has run.
        /// </summary>
        TextBlock tbPublishVersion;
        #endregion

        #region Properties

        public AnswerTag AnswerTag { get; set; }
        public bool FakePrice { get; set; }

        public string CompareImagePath
        {
            get { return m_sCompareImagePath; }
            set { m_sCompareImagePath = value; }
        }

        /// <summary>
        /// Selection state lives on the answer border's flag, not in a field of this class.
        /// </summary>
        public bool Selected
        {
            get { return brdAnswer.IsAnswerSelected; }
            set { brdAnswer.IsAnswerSelected = value; }
        }

        public string AnswerDescription
        {
            get { return tbAnswerDescription.Text; }
            set { tbAnswerDescription.Text = value; }
        }

        /// <summary>
        /// Setting the title also copies it into the tooltip, so the two always match.
        /// </summary>
        public string AnswerTitle
        {
            get { return tbAnswerTitle.Text; }
            set 
            { 
                tbAnswerTitle.Text = value;
                tbAnswerTitle.ToolTip = value;
                
            }
        }

        public string AnswerPrice
        {
            get { return tbAnswerPrice.Text; }
            set { tbAnswerPrice.Text = value; }
        }

        public string AnswerPriceColumnText
        {
            get { return tbAnswerPriceColumnText.Text; }
            set { tbAnswerPriceColumnText.Text = value; }
        }

        /// <summary>
        /// Write-only; it affects only the code-built version text block, which starts collapsed.
        /// </summary>
        public System.Windows.Visibility PublishVersionRowVisibility
        {
            set { tbPublishVersion.Visibility = value; }
        }

        public double AnswerPriceValue { get; set; }

        /// <summary>
        /// Write-only entry point that routes through ImageSizePrivate so the image row and column
        /// are resized along with the stored value.
        /// </summary>
        public double ImageSize
        {
            set { ImageSizePrivate = value; }
        }

        private double ImageSizePrivate
        {
            get { return m_dImageSizePrivate; }
            set
            {
                m_dImageSizePrivate = value;
                // Row height and column width both get the size plus 4 pixels, keeping the image
                // cell square; for example, 64 gives a 68 by 68 pixel cell.
                rowImage.Height = new GridLength(m_dImageSizePrivate + 4, GridUnitType.Pixel);
                colImage.Width = new GridLength(m_dImageSizePrivate + 4, GridUnitType.Pixel);
            }
        }

        public string PublishVersion
        {
            get
            {
                return tbPublishVersion.Text;
            }
            set
            {
                tbPublishVersion.Text = value;
                tbPublishVersion.ToolTip = value;
            }
        }
		#endregion

        #region Construction
        /// <summary>
        /// InitializeComponent must run before InitializePublishVersion, because the latter adds
        /// its text block to grdCompare, which only exists once the XAML is loaded.
        /// </summary>
        public AdvancedAnswerControlWPF(System.Windows.Media.ImageSource icon)
        {
            InitializeComponent();
            InitializePublishVersion();
            m_oIcon = icon;
        }
        #endregion

		#region Public Methods

        /// <summary>
        /// The flag picks the target: true replaces the brand icon, false replaces the main answer
        /// image.
        /// </summary>
        public void SetImage(BitmapImage newImage, bool forBrandIcon)
        {
            if (forBrandIcon)
                this.acBrandIcon.Source = newImage;
            else
                this.acimage.Source = newImage;
        }

        /// <summary>
        /// Sets the pressed flag on the border and on all three text blocks; DisplayAsUnpressed
        /// clears exactly the same four, so they stay in step.
        /// </summary>
        public void DisplayAsPressed()
        {
            brdAnswer.IsAnswerPressed = true;
            tbAnswerTitle.IsAnswerPressed = true;
            tbAnswerPrice.IsAnswerPressed = true;
            tbAnswerDescription.IsAnswerPressed = true;
        }

        public void DisplayAsUnpressed()
        {
            brdAnswer.IsAnswerPressed = false;
            tbAnswerTitle.IsAnswerPressed = false;
            tbAnswerPrice.IsAnswerPressed = false;
            tbAnswerDescription.IsAnswerPressed = false;
        }

        /// <summary>
        /// Focus touches a different set of elements than pressed: the title, the answer border and
        /// the image border, but not the price or description.
        /// </summary>
        public void DisplayAsFocused()
        {
            tbAnswerTitle.IsAnswerFocused = true;
            brdAnswer.IsAnswerFocused = true;
            brdImage.IsAnswerFocused = true;
        }

        public void DisplayAsUnfocused()
        {
            tbAnswerTitle.IsAnswerFocused = false;
            brdAnswer.IsAnswerFocused = false;
            brdImage.IsAnswerFocused = false;
        }

        /// <summary>
        /// Keyboard focus goes to the title text block, not to the control itself.
        /// </summary>
        public void SetFocus()
        {
            tbAnswerTitle.Focus();
        }

        /// <summary>
        /// Each element gets the style that UIHelper finds for its target kind and key in the given
        /// dictionary, so every key used here must be present in that dictionary.
        /// </summary>
        public void SetStyles(ResourceDictionary styles)
        {
            //setup user control

            this.Style = UIHelper.GetStyle(StyleTarget.UserControl, "AdvancedAnswer", styles);
            
            this.brdAnswer.Style = UIHelper.GetStyle(StyleTarget.Border, "AdvancedAnswerControl", styles);
            this.brdImage.Style = UIHelper.GetStyle(StyleTarget.Border, "AdvancedAnswerImage", styles);

            this.tbAnswerTitle.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "AdvancedAnswerTitleText", styles);
            this.tbAnswerPrice.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "AdvancedAnswerPriceText", styles);
            this.tbAnswerDescription.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "AdvancedAnswerDescriptionText", styles);

            this.tbAnswerPriceColumnText.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "AdvancedAnswerPriceColumnText", styles);

            // The publish-version row, the brand icon and the answer text column are styled the
            // same way as the other elements.
            rowPublishVersion.Style = UIHelper.GetStyle(StyleTarget.Row, "AdvancedAnswerPublishVersion", styles);
            acBrandIcon.Style = UIHelper.GetStyle(StyleTarget.Image, "AdvancedAnswerBrandIcon", styles);
            colAnswerText.Style = UIHelper.GetStyle(StyleTarget.Column, "AdvancedAnswerAnswerTextColumn", styles);
        }

        /// <summary>
        /// Every click creates and shows a new comparison window; Show returns at once and does not
        /// wait for that window to close.
        /// </summary>
        private void CompareHyperlink_Click(object sender, RoutedEventArgs e)
        {
            ComparisonDisplay CompareWindow = new ComparisonDisplay(m_oIcon, CompareImagePath);
            CompareWindow.Show();
        }

        private void InitializePublishVersion()
        {
            // Top-aligned, horizontally centred text with font size 10.
            tbPublishVersion = new TextBlock
            {
                VerticalAlignment = System.Windows.VerticalAlignment.Top,
                HorizontalAlignment = System.Windows.HorizontalAlignment.Center,
                FontSize = 10
            };
            // Starts collapsed until a caller sets PublishVersionRowVisibility.
            tbPublishVersion.Visibility = System.Windows.Visibility.Collapsed;
            grdCompare.Children.Add(this.tbPublishVersion);
            // The attached row is set after the block is added, placing it in the second row of
            // grdCompare.
            Grid.SetRow(tbPublishVersion, 1);
        }
        #endregion
    }
}
