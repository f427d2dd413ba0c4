/*
 * Builds a WPF control in a three-column grid: the product tree on the left, a draggable splitter,
 * and on the right a clickable path header above a scrolling wrap panel of image tiles. Hosts call
 * Initialize, then ShowImages whenever the tree's selection changes; ShowImages clears the old
 * tiles, rebuilds the header and creates one tile per entry, wiring each tile's events to handlers
 * here. Mouse, keyboard, menu and number wide input all end in Choose, which raises the windowset,
 * tree node or quick code event according to the tile's Tag. The tile list, the focused tile and
 * the drag start point are shared by these handlers, and Clear and UnwireEvents detach the
 * handlers before tiles are dropped.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media.Imaging;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;

namespace WeltaRia.UI
{
    /// <summary>
    /// The product tree beside the images of the selected node: its windowsets, quick codes and child nodes
    /// (ProductTreeImage tiles). Choosing an image (double click, Enter, the Select menu or a number wide button)
    /// raises the event of its kind; the hosts (the product selection form, the room editor) fill the images through
    /// ShowImages when the tree's selection changes.
    /// </summary>
    public class ProductTreeAndImagesControl : UserControl
    {
        #region Events

        /// <summary>
        /// oWS is the windowset fetched for number wide display and can be null if none was
        /// fetched; NumberWideAnswer is null when no answer applies.
        /// </summary>
        public delegate void WindowsetChosenHandler(WindowSetImages ChosenImage, AWindowset oWS, Answer NumberWideAnswer);
        public delegate void TreeNodeChosenHandler(TreeNodeInTree ChosenTreeNode);
        public delegate void QuickCodeChosenHandler(QuickCodeInTree ChosenQuickCode);
        public delegate void NavigateToSpecifiedNodeHandler(TreeViewItem NavigateNode);
        /// <summary>
        /// The host answers with the windowset behind the image; ShowNumberWideAnswers stores the
        /// result on the tile and asks again only while it is null.
        /// </summary>
        public delegate AWindowset GetWindowsetForImageNumberWideDisplayHandler(WindowSetImages SelectedWindowSetImage);
        public delegate void ImagePartsClickHandler(IProductTreeImage ChosenImage);
        /// <summary>
        /// Receives the WindowSetID of the dragged windowset image.
        /// </summary>
        public delegate void ProductTreeImageDragging(int DragID);

        public event WindowsetChosenHandler WindowsetChosen;
        public event TreeNodeChosenHandler TreeNodeChosen;
        public event QuickCodeChosenHandler QuickCodeChosen;
        public event NavigateToSpecifiedNodeHandler NavigateToSpecifiedNode;
        /// <summary>
        /// Like any event with a return value, only the last subscriber's result reaches the
        /// caller.
        /// </summary>
        public event GetWindowsetForImageNumberWideDisplayHandler GetWindowsetForImageNumberWideDisplay;
        public event ImagePartsClickHandler ImagePartsClick;
        public event ProductTreeImageDragging Dragging;

        /// <summary>The tree's own selection event.</summary>
        public event ProductTreeViewControl.OnSelectedItemHandler HandleSelectedItem
        {
            // The subscription is kept by the tree control itself, not by this control.
            add { ProductTreeViewControl.HandleSelectedItem += value; }
            remove { ProductTreeViewControl.HandleSelectedItem -= value; }
        }

        #endregion

        #region Private Data

        /// <summary>
        /// Starts at a fixed 250 pixels; SetTreeWidth and SetTreeAndImagesWidthsAsRelative replace
        /// that.
        /// </summary>
        private readonly ColumnDefinition m_colTree = new ColumnDefinition();
        private readonly ColumnDefinition m_colImages = new ColumnDefinition();
        private readonly TextBlock m_txtHeader = new TextBlock();
        private readonly WrapPanel m_pnlImages = new WrapPanel();
        private readonly DockPanel m_pnlRight = new DockPanel();
        /// <summary>
        /// Holds the tiles in the same order as m_pnlImages.Children; ItemCount and FocusFirstItem
        /// read it.
        /// </summary>
        private readonly List<ProductTreeImage> m_lImages = new List<ProductTreeImage>();
        /// <summary>
        /// Null after Clear and until a tile is clicked or FocusFirstItem runs.
        /// </summary>
        private ProductTreeImage m_oFocusedImage;
        private ParadigmPlusAppConfig m_oAppConfig;
        private bool m_bSelectNumberWide;
        /// <summary>
        /// Recorded on each left button press, relative to this control, and compared with the
        /// pointer by Image_MouseMove.
        /// </summary>
        private System.Windows.Point m_oDragStart;

        #endregion

        #region Constructor

        public ProductTreeAndImagesControl()
        {
            ProductTreeViewControl = new ProductTreeViewControl();
            // Removed again in UnwireEvents.
            ProductTreeViewControl.EnterSelectedItem += ProductTreeViewControl_EnterSelectedItem;

            m_colTree.Width = new GridLength(250);
            // The middle column sizes to the splitter, and the images column takes whatever width
            // is left.
            m_colImages.Width = new GridLength(1, GridUnitType.Star);
            Grid grdMain = new Grid();
            grdMain.ColumnDefinitions.Add(m_colTree);
            grdMain.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Auto });
            grdMain.ColumnDefinitions.Add(m_colImages);

            // With no column set, the tree goes into column 0.
            grdMain.Children.Add(ProductTreeViewControl);
            // Stretch lets the splitter resize the two columns on either side of it.
            GridSplitter oSplitter = new GridSplitter { Width = 5, HorizontalAlignment = HorizontalAlignment.Stretch };
            Grid.SetColumn(oSplitter, 1);
            grdMain.Children.Add(oSplitter);

            m_txtHeader.Margin = new Thickness(4);
            m_txtHeader.TextWrapping = TextWrapping.Wrap;
            DockPanel.SetDock(m_txtHeader, Dock.Top);
            m_pnlRight.Children.Add(m_txtHeader);
            // As the DockPanel's last child, the scroll viewer fills the space under the header.
            m_pnlRight.Children.Add(new ScrollViewer { Content = m_pnlImages, VerticalScrollBarVisibility = ScrollBarVisibility.Auto });
            Grid.SetColumn(m_pnlRight, 2);
            grdMain.Children.Add(m_pnlRight);

            Content = grdMain;
            DisplayHeader = true;
        }

        #endregion

        #region Public Properties

        public ProductTreeViewControl ProductTreeViewControl { get; private set; }

        public ConfiguratorAppObject ConfigAppObject { get; set; }

        public bool DisplayHeader
        {
            // Collapsed, not Hidden, so a hidden header gives its height back to the images.
            get { return m_txtHeader.Visibility == Visibility.Visible; }
            set { m_txtHeader.Visibility = value ? Visibility.Visible : Visibility.Collapsed; }
        }

        /// <summary>A windowset image can be dragged out (its WindowSetID, through Dragging).</summary>
        public bool EnableDrag { get; set; }

        /// <summary>Enter on a focused image chooses it.</summary>
        public bool UseHitEnterLabel { get; set; }

        /// <summary>
        /// Read only when tiles are created, so a change affects the tiles shown from then on.
        /// </summary>
        public bool SelectMenuOptionVisible { get; set; }

        /// <summary>Offers Parts on the windowset and tree node images (in the images shown from now on).</summary>
        public bool PartsMenuOptionVisible { get; set; }

        /// <summary>Enter in the tree chooses the only image shown.</summary>
        public bool EnterSelectsSingleImageEntry { get; set; }

        /// <summary>
        /// Counts the tiles shown now, not the entries the host passed.
        /// </summary>
        public int ItemCount
        {
            get { return m_lImages.Count; }
        }

        #endregion

        #region Public Methods

        /// <summary>SelectNumberWide: a windowset image offers its number wide answers as buttons.</summary>
        public void Initialize(ParadigmPlusAppConfig AppConfig, bool SelectNumberWide)
        {
            m_oAppConfig = AppConfig;
            m_bSelectNumberWide = SelectNumberWide;
        }

        public void SetTreeWidth(int Width)
        {
            // Sets an absolute width in pixels, replacing any proportion set by
            // SetTreeAndImagesWidthsAsRelative.
            m_colTree.Width = new GridLength(Width);
        }

        public int GetTreeWidth()
        {
            // An absolute width gives the value that was set; a proportional one gives the
            // rendered width truncated, for example 312.6 becomes 312.
            return m_colTree.Width.IsAbsolute ? (int)m_colTree.Width.Value : (int)m_colTree.ActualWidth;
        }

        /// <summary>From now on tree and images share a resized control in the proportion they have now.</summary>
        public void SetTreeAndImagesWidthsAsRelative()
        {
            // ActualWidth is zero until layout has run, so a call before the control is shown
            // changes nothing. Rendered widths of 250 and 750 become 250* and 750*, keeping the
            // 1:3 split when the control is resized.
            if (m_colTree.ActualWidth > 0 && m_colImages.ActualWidth > 0)
            {
                m_colTree.Width = new GridLength(m_colTree.ActualWidth, GridUnitType.Star);
                m_colImages.Width = new GridLength(m_colImages.ActualWidth, GridUnitType.Star);
            }
        }

        public void SetImagesVisible(bool Visible)
        {
            // Hidden keeps the panel's space in the layout, unlike Collapsed.
            m_pnlRight.Visibility = Visible ? Visibility.Visible : Visibility.Hidden;
        }

        public void SelectFirstNodeAndFocus()
        {
            ProductTreeViewControl.SelectFirstNodeAndFocus();
        }

        public void FocusFirstItem()
        {
            // No-op when no tiles are shown.
            if (m_lImages.Count > 0)
            {
                FocusImage(m_lImages[0]);
            }
        }

        public void Clear()
        {
            // Handlers are detached before the tiles are dropped, so removed tiles stop calling
            // into this control.
            foreach (ProductTreeImage oImage in m_lImages)
            {
                UnwireImage(oImage);
            }
            m_lImages.Clear();
            m_pnlImages.Children.Clear();
            m_oFocusedImage = null;
            // The header goes too; ShowImages sets it again right after.
            m_txtHeader.Inlines.Clear();
        }

        /// <summary>The header names the node's path; each level of it navigates to that node, the first to the top.</summary>
        public void SetHeaderFromTreeNode(TreeViewItem TreeNode)
        {
            m_txtHeader.Inlines.Clear();
            List<TreeViewItem> lPath = new List<TreeViewItem>();
            // A top-level item's Parent is the TreeView, which is not a TreeViewItem, so the as
            // cast gives null there and ends the walk. Inserting at 0 puts the root first: C under
            // B under A gives A, B, C and the header "/ A / B / C /".
            for (TreeViewItem oNode = TreeNode; oNode != null; oNode = oNode.Parent as TreeViewItem)
            {
                lPath.Insert(0, oNode);
            }
            // The leading link passes a null node, which the host receives as the top of the tree.
            m_txtHeader.Inlines.Add(NavigationLink("/", null));
            foreach (TreeViewItem oNode in lPath)
            {
                m_txtHeader.Inlines.Add(" ");
                // Convert.ToString turns a null header into an empty string.
                m_txtHeader.Inlines.Add(NavigationLink(Convert.ToString(oNode.Header), oNode));
                m_txtHeader.Inlines.Add(" /");
            }
        }

        /// <summary>Shows one image for each entry (a null list shows none) under the header of TreeNode.</summary>
        public void ShowImages(IEnumerable<IProductTreeImage> Images, TreeViewItem TreeNode)
        {
            // Clears and sets the header before checking the list, so a null list still shows the
            // node's path with no tiles.
            Clear();
            SetHeaderFromTreeNode(TreeNode);
            if (Images == null)
                return;
            foreach (IProductTreeImage oData in Images)
            {
                // Quick code tiles never offer Parts.
                bool bPartsMenu = PartsMenuOptionVisible && (oData is WindowSetImages || oData is TreeNodeInTree);
                ProductTreeImage oImage = new ProductTreeImage(oData, null, bPartsMenu, SelectMenuOptionVisible);
                oImage.Width = 160;
                oImage.Margin = new Thickness(4);
                oImage.Focusable = true;
                // LoadImage returns null when there is nothing to load or loading fails.
                oImage.SetImage(LoadImage(oData));
                oImage.ImageSelected += Image_ImageSelected;
                oImage.PartsSelected += Image_PartsSelected;
                oImage.NumberWideSelected += Image_NumberWideSelected;
                oImage.MouseLeftButtonDown += Image_MouseLeftButtonDown;
                oImage.MouseMove += Image_MouseMove;
                oImage.KeyDown += Image_KeyDown;
                // Every new tile starts unfocused; none is focused until a click or
                // FocusFirstItem.
                oImage.DisplayAsUnfocused();
                m_lImages.Add(oImage);
                m_pnlImages.Children.Add(oImage);
            }
        }

        public void UnwireEvents()
        {
            // For a host to call before it drops the control: removes the tree subscription and
            // every tile's handlers.
            ProductTreeViewControl.EnterSelectedItem -= ProductTreeViewControl_EnterSelectedItem;
            Clear();
        }

        #endregion

        #region Private Methods

        private Hyperlink NavigationLink(string Text, TreeViewItem Node)
        {
            Hyperlink oLink = new Hyperlink(new Run(Text));
            // The lambda captures Node, so each link navigates to its own level.
            oLink.Click += (sender, e) => NavigateToSpecifiedNode?.Invoke(Node);
            return oLink;
        }

        /// <summary>The image's stream, else its file under the base path; null when it has neither.</summary>
        private static BitmapImage LoadImage(IProductTreeImage Data)
        {
            try
            {
                Stream oStream = Data.ImageStream;
                string sPath = null;
                // The stream wins; the file is used only when there is no stream and the relative
                // path is not empty. A null base path combines with an empty string, which leaves
                // the path relative to the current directory, as GetFullPath resolves it.
                if (oStream == null && !string.IsNullOrEmpty(Data.ImageRelativePath))
                {
                    sPath = Path.Combine(Data.ImageBasePath ?? string.Empty, Data.ImageRelativePath);
                    if (!File.Exists(sPath))
                        return null;
                }
                else if (oStream == null)
                {
                    return null;
                }
                BitmapImage oBitmap = new BitmapImage();
                oBitmap.BeginInit();
                // OnLoad decodes the whole image during EndInit, so the stream or file is not
                // needed afterwards.
                oBitmap.CacheOption = BitmapCacheOption.OnLoad;
                if (oStream != null)
                {
                    // Rewinding makes the decode start at the beginning even if the stream's
                    // position was moved by an earlier read.
                    if (oStream.CanSeek)
                        oStream.Position = 0;
                    oBitmap.StreamSource = oStream;
                }
                else
                {
                    oBitmap.UriSource = new Uri(Path.GetFullPath(sPath));
                }
                oBitmap.EndInit();
                return oBitmap;
            }
            catch (Exception)
            {
                // An image that does not load leaves the tile with its label only.
                return null;
            }
        }

        private void FocusImage(ProductTreeImage Image)
        {
            // Clicking the tile that already has focus does not unfocus it first.
            if (m_oFocusedImage != null && m_oFocusedImage != Image)
            {
                m_oFocusedImage.DisplayAsUnfocused();
            }
            m_oFocusedImage = Image;
            Image.DisplayAsFocused();
            Image.SetFocus();
            // Focusing a tile is what brings up its number wide buttons.
            ShowNumberWideAnswers(Image);
        }

        /// <summary>
        /// A focused windowset image offers the answers of its windowset's visible number wide layout question, when
        /// SelectNumberWide was asked for and the host hands on the windowset.
        /// </summary>
        private void ShowNumberWideAnswers(ProductTreeImage Image)
        {
            WindowSetImages oWSI = Image.Tag as WindowSetImages;
            // Nothing is shown unless Initialize asked for number wide selection, the tile is a
            // windowset image that allows it, and a host answers
            // GetWindowsetForImageNumberWideDisplay.
            if (!m_bSelectNumberWide || oWSI == null || !oWSI.CanDisplayNumberWide || GetWindowsetForImageNumberWideDisplay == null)
                return;
            if (Image.WindowSetForNumberWideDisplay == null)
            {
                // Stored on the tile, so the host is asked once per tile unless it returned null.
                Image.WindowSetForNumberWideDisplay = GetWindowsetForImageNumberWideDisplay(oWSI);
            }
            if (Image.WindowSetForNumberWideDisplay == null)
                return;
            foreach (Question oQuestion in Image.WindowSetForNumberWideDisplay.LayoutQuestions)
            {
                if (oQuestion.Visible && oQuestion.LayoutQuestionType == LayoutQuestionTypes.NumberWide)
                {
                    AnswerList lAnswers = oQuestion.GetVisibleAnswers();
                    // One slot more than answers: the last (null) ends the list for DisplayNumberWideAnswers.
                    Answer[] aAnswers = new Answer[lAnswers.Count + 1];
                    // For three visible answers the array has four slots, the last left null.
                    lAnswers.CopyTo(aAnswers, 0);
                    if (lAnswers.Count > 0)
                        Image.DisplayNumberWideAnswers(aAnswers);
                    // Only the first visible number wide question is used; with no visible answers
                    // it shows nothing.
                    break;
                }
            }
        }

        /// <summary>Raises the event of the image's kind; a null number wide answer leaves the number wide open.</summary>
        private void Choose(ProductTreeImage Image, Answer NumberWideAnswer)
        {
            object oData = Image.Tag;
            if (oData is WindowSetImages)
            {
                // Without an answer from a button, as with a double click or Enter, the tile's
                // only answer is used if it has exactly one.
                WindowsetChosen?.Invoke((WindowSetImages)oData, Image.WindowSetForNumberWideDisplay, NumberWideAnswer ?? Image.NumberWideAnswerIfOnlyOnePresent);
            }
            else if (oData is TreeNodeInTree)
            {
                // A Tag of any other type raises no event.
                TreeNodeChosen?.Invoke((TreeNodeInTree)oData);
            }
            else if (oData is QuickCodeInTree)
            {
                QuickCodeChosen?.Invoke((QuickCodeInTree)oData);
            }
        }

        private void UnwireImage(ProductTreeImage Image)
        {
            Image.ImageSelected -= Image_ImageSelected;
            Image.PartsSelected -= Image_PartsSelected;
            Image.NumberWideSelected -= Image_NumberWideSelected;
            Image.MouseLeftButtonDown -= Image_MouseLeftButtonDown;
            Image.MouseMove -= Image_MouseMove;
            Image.KeyDown -= Image_KeyDown;
        }

        #endregion

        #region Event Handlers

        private void ProductTreeViewControl_EnterSelectedItem(object sender, KeyEventArgs e)
        {
            // Marked handled only when a tile was chosen, so otherwise the key goes on to the
            // tree.
            if (EnterSelectsSingleImageEntry && m_lImages.Count == 1)
            {
                Choose(m_lImages[0], null);
                e.Handled = true;
            }
        }

        private void Image_ImageSelected(object sender, RoutedEventArgs e)
        {
            Choose((ProductTreeImage)sender, null);
        }

        private void Image_PartsSelected(object sender, RoutedEventArgs e)
        {
            ImagePartsClick?.Invoke((IProductTreeImage)((ProductTreeImage)sender).Tag);
        }

        private void Image_NumberWideSelected(ProductTreeImage Source, Answer Answer)
        {
            Choose(Source, Answer);
        }

        private void Image_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            ProductTreeImage oImage = (ProductTreeImage)sender;
            // Recorded on every press, so the drag distance is measured from the latest press.
            m_oDragStart = e.GetPosition(this);
            // The first press of a double click has ClickCount 1 and focuses the tile; the second
            // chooses it.
            if (e.ClickCount == 2)
            {
                Choose(oImage, null);
            }
            else
            {
                FocusImage(oImage);
            }
        }

        private void Image_MouseMove(object sender, MouseEventArgs e)
        {
            WindowSetImages oWSI = ((ProductTreeImage)sender).Tag as WindowSetImages;
            // A drag needs EnableDrag, a windowset tile, the left button held down and a Dragging
            // subscriber.
            if (EnableDrag && oWSI != null && e.LeftButton == MouseButtonState.Pressed && Dragging != null)
            {
                Vector oMoved = e.GetPosition(this) - m_oDragStart;
                // Raised once the pointer has moved beyond the system's minimum drag distance
                // along either axis; for example a 5 pixel horizontal move against a 4 pixel
                // minimum raises it.
                if (Math.Abs(oMoved.X) > SystemParameters.MinimumHorizontalDragDistance || Math.Abs(oMoved.Y) > SystemParameters.MinimumVerticalDragDistance)
                {
                    Dragging(oWSI.WindowSetID);
                }
            }
        }

        private void Image_KeyDown(object sender, KeyEventArgs e)
        {
            ProductTreeImage oImage = (ProductTreeImage)sender;
            // Enter chooses only when UseHitEnterLabel is set; otherwise the key is not handled
            // here.
            if (e.Key == Key.Return && UseHitEnterLabel)
            {
                Choose(oImage, null);
                e.Handled = true;
            }
            else if (e.Key >= Key.D0 && e.Key <= Key.D9)
            {
                // Only the top-row digit keys are checked; Key.D3 minus Key.D0 gives 3, passed as
                // "3". The key counts as handled only when the tile accepted the digit.
                e.Handled = oImage.SelectNumberWideFromKeyboard(((int)(e.Key - Key.D0)).ToString());
            }
        }

        #endregion
    }
}
