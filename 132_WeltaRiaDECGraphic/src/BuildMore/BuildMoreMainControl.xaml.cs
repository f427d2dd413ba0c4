/*
 * Hosts the accept and cancel buttons of the build-more dialog and takes their labels from string
 * resources. Initialize must be called with the owning window first. Until then, cancelling does
 * nothing; after it, cancelling sets the window's dialog result to false and closes the window.
 */
using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic.BuildMore
{
	/// <summary>
	/// Interaction logic for BuildMoreMainControl.xaml
	/// </summary>
	public partial class BuildMoreMainControl : UserControl
	{
		#region Constructors

        public BuildMoreMainControl()
        {
            InitializeComponent();

            //Load the string reources
            buttonAccept.Content = DecGraphicResources.Strings.TextEntryAcceptButtonText;
            buttonCancel.Content = DecGraphicResources.Strings.CancelConfiguratorButtonText;
        }

        #endregion

        #region Instance Fields

        private BuildMoreWindow _parentWindow;

        #endregion

        #region Events

        #region Event Handlers

        private void buttonAccept_Click(object sender, RoutedEventArgs e)
        {
        }

        private void buttonCancel_Click(object sender, RoutedEventArgs e)
        {
            // The false result set here survives the window's Closing handler, which fills in true
            // only when no result was set before.
            CloseMainWindow(false);
        }

        #endregion

        #endregion

        #region Public Methods

        /// <summary>
        /// Initialize
        /// </summary>
        public void Initialize(BuildMoreWindow parentWindow)
        {
            _parentWindow = parentWindow;
        }

        #endregion

        #region Private Methods

        private void CloseMainWindow(bool dialogResult)
        {
            // This is null until Initialize runs, so a click before then leaves the window open.
            if (_parentWindow != null)
            {
                _parentWindow.DialogResult = dialogResult;
                _parentWindow.Close();
            }
        }
        #endregion
    }
}
