/*
 * Shows a set of favorites as child tiles in a wrap panel, lets the user narrow them by typed
 * text, and takes on the answer tag of whichever tile is clicked. InitializedFiteringControl
 * stores the favorites and the client label and builds the tiles. SetStyles keeps the style
 * dictionary that each tile built afterwards receives, so tiles are styled only if it runs before
 * they are built. Typing rebuilds the panel from the stored collection. A clicked tile raises an
 * event that copies its tag here and sets a flag that lets the next left-button press through.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Animation;
using System.Windows.Media.Effects;
using System.Windows.Input;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for FilterMyFavoriteUserControl.xaml
    /// </summary>
    public partial class FilterMyFavoriteUserControl : BaseAnswerControlWPF
    {
        /// <summary>
        /// Signature for the tile's FavoriteClicked event, where the handler receives the tile that
        /// was clicked.
        /// </summary>
        public delegate void MyFavoritesUserControlEventHandlerWPF(MyFavoritesUserControl MyFavoriteSource);

        /// <summary>
        /// Set by a tile click and cleared by every left-button press handled here.
        /// </summary>
        private bool IsFavoriteClick { get; set; }
        private ZALDETIA.CommonLibrary.Favorites m_MyFavorites;
        private string m_ClientLabel;
        private ResourceDictionary _styles;

        public FilterMyFavoriteUserControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The client label fills the prompt text and is handed to every tile. AnswerTag is reset
        /// to an empty tag after the tiles are built, so no favorite counts as picked yet.
        /// </summary>
        public void InitializedFiteringControl(ZALDETIA.CommonLibrary.Favorites favorites, string clientLabel)
        {
            m_MyFavorites = favorites;
            m_ClientLabel = clientLabel;
            textBlockFilterPrompt.Text = string.Format(WeltaRia.DECGraphic.DecGraphicResources.Strings.FilterByNameAndPrimaryClient, clientLabel);
            this.PopulateFavoriteControl(favorites);
            this.AnswerTag = new AnswerTag();
        }

        public override void SetStyles(ResourceDictionary styles)
        {
            if (styles != null)
            {
                _styles = styles;
                this.borderFavoritesFilter.Style = ZALDETIA.CommonLibrary.UIHelper.GetStyle(StyleTarget.Border, "FavoritesFilter", styles);
                textBlockFilterPrompt.Style = ZALDETIA.CommonLibrary.UIHelper.GetStyle(StyleTarget.TextBlock, "FavoritesFilterPrompt", styles);
                textBoxFavoritesFilter.Style = ZALDETIA.CommonLibrary.UIHelper.GetStyle(StyleTarget.TextBox, "FavoritesFilter", styles);
            }
        }

        private void myFavoriteCT_FavoriteClicked(MyFavoritesUserControl MyFavoriteSource)
        {
            this.AnswerTag = new AnswerTag();
            // The control's answer becomes the tile's tag, which AddFavoriteToControl filled with
            // the favorite's ID and brand.
            this.AnswerTag = MyFavoriteSource.AnswerTag;
            IsFavoriteClick = true;
        }

        private void PopulateFavoriteControl(Favorites favorites)
        {
            // Clearing first makes each rebuild replace the tiles instead of appending to them.
            wrapPanelFavoritesHost.Children.Clear();
            foreach (var favorite in favorites)
            {
                AddFavoriteToControl(favorite);
            }
        }

        private void AddFavoriteToControl(Favorite favorite)
        {
            // IntID carries the favorite's ID and BrandID its brand. This tag is what a click
            // later hands back to this control.
            AnswerTag myFavoriteAT = new AnswerTag();
            myFavoriteAT.IntID = favorite.FavoriteID;
            myFavoriteAT.BrandID = favorite.BrandID;
            MyFavoritesUserControl myFavoriteCT = new MyFavoritesUserControl();
            myFavoriteCT.AnswerTag = myFavoriteAT;
            myFavoriteCT.InitializedObject(favorite, m_ClientLabel);
            myFavoriteCT.FavoriteClicked += new MyFavoritesUserControlEventHandlerWPF(myFavoriteCT_FavoriteClicked);
            myFavoriteCT.SetStyles(_styles);
            wrapPanelFavoritesHost.Children.Add(myFavoriteCT);
        }

        private void UserControl_MouseLeftButtonDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            // A press is marked handled unless a tile click set the flag before this handler ran.
            // Either way the flag is reset, so it covers one press only.
            if (!IsFavoriteClick)
            {
                //Supresses the mouse events
                e.Handled = true;
            }
            IsFavoriteClick = false;
        }

        private void UserControl_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            //Supresses the mouse events
            e.Handled = true;
        }

        private void txtFilter_TextChange(object sender, TextChangedEventArgs e)
        {
            string sFavoriteName = textBoxFavoritesFilter.Text;

            // Empty text restores the full list rather than showing nothing.
            if (string.IsNullOrEmpty(sFavoriteName))
            {
                PopulateFavoriteControl(m_MyFavorites);
                return;
            }

            wrapPanelFavoritesHost.Children.Clear();

            // Matching is a case-insensitive substring test on either the favorite's name or its
            // client name. For example, the text "ab" keeps a favorite named "Lab Set" because
            // "lab set" contains "ab".
            var result = m_MyFavorites.ToList().Where(x => x.Name.ToLower().Contains(sFavoriteName.ToLower()) || x.ClientName.ToLower().Contains(sFavoriteName.ToLower()));

            // With no match the panel stays empty after the clear above.
            if (result != null && result.Count() > 0)
            {
                List<Favorite> favoriteList = result.ToList<Favorite>();
                foreach (var favorite in favoriteList)
                {
                    AddFavoriteToControl(favorite);
                }
            }
        }
    }
}
