using System.Windows;
using System.Windows.Controls;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DECGraphic
{
	/// <summary>
	/// Interaction logic for AssessmentTileControl.xaml
	/// </summary>
	public partial class AssessmentTileControl : UserControl
	{
        #region Attribtes

        /// <summary>
        /// Dependency property for the answer image style.
        /// </summary>
        public static readonly DependencyProperty AnswerImageStyleProperty =
            DependencyProperty.Register("AnswerImageStyle", typeof(Style), typeof(AssessmentTileControl));

        #endregion // Attributes

        #region Constructor(s)

        public AssessmentTileControl()
        {
            this.InitializeComponent();

            return;
        }

        #endregion // Constructor(s)

        #region Public Methods

        /// <summary>
        /// Sets the embedded controls' styles as determined
        /// by the ResourceDictionary for question graphics.
        /// </summary>
        internal void SetStyles(ResourceDictionary Styles)
        {
            SetStyles(Styles, false);
            return;
        }

        /// <summary>
        /// Sets the embedded controls' styles as determined
        /// by the ResourceDictionary for question graphics.
        /// </summary>
        internal void SetStyles(ResourceDictionary Styles, bool IsPhoto)
        {
            this.Style = UIHelper.GetStyle(StyleTarget.UserControl, "AssessmentTile", Styles);

            borderMainMask.Style = UIHelper.GetStyle(StyleTarget.Border, "AssessmentTileMain", Styles);
                borderMainReal.Style = UIHelper.GetStyle(StyleTarget.Border, "AssessmentTileMain", Styles);
                borderHeader.Style = UIHelper.GetStyle(StyleTarget.Border, "AssessmentTileHeader", Styles);
                    textHeader.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "AssessmentTileHeader", Styles);
                textAnswer.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "AssessmentTileBody", Styles);
                AnswerImageStyle = UIHelper.GetStyle(StyleTarget.Image, IsPhoto ? "AssessmentTileBodyPhoto" : "AssessmentTileBody", Styles);
                imageMismatch.Style = UIHelper.GetStyle(StyleTarget.Image, "AssessmentTileMismatch", Styles);
                imageNotes.Style = UIHelper.GetStyle(StyleTarget.Image, "AssessmentTileNotes", Styles);

            return;
        }

        #endregion // Public Methods

        #region Private Methods

        #region Constructor(s)

        public AssessmentTileControl(AssessmentTileViewModel vm)
            : this()
        {
            this.DataContext = vm;
            return;
        }

        #endregion // Constructor(s)

        #endregion // Private Methods

        #region Events

        #region Delegates

        #endregion // Delegates

        /// <summary>
        /// Indicates the user has clicked the Answer's Image.
        /// </summary>
        public event RoutedEventHandler ImageClicked;

        #endregion // Events

        #region Properties

        /// <summary>
        /// Gets or sets the style applied to the answer image.
        /// </summary>
        public Style AnswerImageStyle
        {
            get
            {
                return (Style)this.GetValue(AnswerImageStyleProperty);
            }
            set
            {
                this.SetValue(AnswerImageStyleProperty, value);
            }
        }

        #endregion // Properties

        #region Event Handlers

        private void btnAnswerImage_Click(object sender, RoutedEventArgs e)
        {
            // if subscribed, invoke handler.
            if (ImageClicked != null)
            {
                ImageClicked(this, e);
            }

            return;
        }

        #endregion
	}
}
