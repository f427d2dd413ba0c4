/*
 * A favorite shown as a styled card with its name, client, description and a preview image. After
 * construction, InitializedObject must be called with the Favorite. That call stores it and fills
 * every text block, and the image too when the favorite has line item data. A left mouse press
 * raises FavoriteClicked with the control as the argument. A double click is marked handled, so it
 * stops at this control. The description box shows a vertical scroll bar only while the mouse is
 * over it.
 */
namespace WeltaRia.DECGraphic {
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.UI;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using System.Windows.Media.Imaging;
    
    
    /// <summary>
    /// Interaction logic for MyFavoritesUserControl.xaml
    /// </summary>
    public partial class MyFavoritesUserControl : BaseAnswerControlWPF {
        
        /// <summary>
        /// Raised from UserControl_MouseLeftButtonDown, passing this control.
        /// </summary>
        public event FilterMyFavoriteUserControl.MyFavoritesUserControlEventHandlerWPF FavoriteClicked;
        
        /// <summary>
        /// Set only by InitializedObject, which the display methods read.
        /// </summary>
        private Favorite m_MyFavorite;
        
        public MyFavoritesUserControl() {
            this.InitializeComponent();
        }
        
        /// <summary>
        /// A null favorite makes DisplayFavoriteInformation throw on its first line.
        /// </summary>
        public void InitializedObject(Favorite favorite, string clientLabel) {
            m_MyFavorite = favorite;
            this.DisplayFavoriteInformation(clientLabel);
        }
        
        public override void SetStyles(ResourceDictionary Styles) {
            // A null dictionary leaves every current style in place.
            if ((Styles != null)) {
                this.borderMainFavorite.Style = UIHelper.GetStyle(StyleTarget.Border, "MainFavorite", Styles);
                this.borderImage.Style = UIHelper.GetStyle(StyleTarget.Border, "FavoriteImage", Styles);
                this.imgPreviewImage.Style = UIHelper.GetStyle(StyleTarget.Image, "FavoriteImage", Styles);
                this.borderDetails.Style = UIHelper.GetStyle(StyleTarget.Border, "FavoriteDetails", Styles);
                this.textBlockFavoriteName.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "FavoriteName", Styles);
                this.textBlockFavoriteToolTip.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "FavoriteNameToolTip", Styles);                
                this.textBlockClient.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "FavoriteClient", Styles);
                this.textBlockClientAnswer.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "FavoriteClientAnswer", Styles);
                this.textBlockClientToolTip.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "FavoriteClientAnswerToolTip", Styles);
                this.textBoxDescription.Style = UIHelper.GetStyle(StyleTarget.TextBox, "FavoriteDescription", Styles);
            }
        }
        
        private void DisplayFavoriteInformation(string clientLabel) {
            this.textBlockFavoriteName.Text = m_MyFavorite.Name;
            this.textBlockClientAnswer.Text = m_MyFavorite.ClientName;
            this.textBoxDescription.Text = m_MyFavorite.Description;

            // The tooltip blocks repeat the name and client text, which shows the full values when
            // hovering.
            this.textBlockFavoriteToolTip.Text = m_MyFavorite.Name;
            this.textBlockClientToolTip.Text = m_MyFavorite.ClientName;
            // A label of "Client" is shown as "Client:".
            this.textBlockClient.Text = clientLabel + ":";
            this.DisplayImage();
        }
        
        private void DisplayImage() {
            // With no line item data no image is built, and any earlier Source stays.
            if ((m_MyFavorite.LineItemMaster != null)) {
                BitmapImage previewImage = new BitmapImage();
                // BitmapImage only accepts StreamSource between BeginInit and EndInit. EndInit is
                // where the stream is read.
                previewImage.BeginInit();
                previewImage.StreamSource = ZALDETIA.CommonLibrary.UI.ImageHelpers.CreateImage(m_MyFavorite);
                previewImage.EndInit();
                this.imgPreviewImage.Source = previewImage;
            }
        }
        
        private void UserControl_MouseLeftButtonDown(object sender, MouseButtonEventArgs e) {
            // With no subscribers nothing happens.
            if ((this.FavoriteClicked != null)) {
                this.FavoriteClicked(this);
            }
        }
        
        private void UserControl_MouseDoubleClick(object sender, MouseButtonEventArgs e) {
            // Marking the event handled stops the double click from bubbling to parent elements.
            e.Handled = true;
        }
        
        private void txtDescription_MouseEnter(object sender, MouseEventArgs e) {
            // The scroll bar appears only while the mouse is over the description.
            this.textBoxDescription.VerticalScrollBarVisibility = ScrollBarVisibility.Auto;
        }
        
        private void txtDescription_MouseLeave(object sender, MouseEventArgs e) {
            this.textBoxDescription.VerticalScrollBarVisibility = ScrollBarVisibility.Disabled;
        }
    }
}
