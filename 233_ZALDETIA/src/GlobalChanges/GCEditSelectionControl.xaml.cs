/*
 * Shows one change's question, answer and image above a list of line items with checkboxes. Ticks
 * can be set in several ways: Select All/None, Enter on the selected row, or a left click on a
 * row. A click or Enter on a hidden row toggles the visible row that shares its LineItemMasterID.
 * The column headers are dependency properties whose setters ignore null or empty text, so the
 * resource defaults survive an empty override. When the list is resized, the description column
 * takes up the spare width.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// Interaction logic for GCEditSelectionControl.xaml
    /// </summary>
    public partial class GCEditSelectionControl : UserControl
    {
        #region Dependency Properties
        public static DependencyProperty LineNumberColumnNameProperty = 
            DependencyProperty.Register("LineNumberColumnName", typeof(string), typeof(GCEditSelectionControl));

        public static DependencyProperty DescriptionColumnNameProperty =
            DependencyProperty.Register("DescriptionColumnName", typeof(string), typeof(GCEditSelectionControl));

        public static DependencyProperty CommentColumnNameProperty =
           DependencyProperty.Register("CommentColumnName", typeof(string), typeof(GCEditSelectionControl));
        #endregion

        private GridViewColumn m_oDescriptionCol = null;

        /// <summary>
        /// Constructor
        /// </summary>
        public GCEditSelectionControl()
        {
            InitializeComponent();
            LineNumberColumnName = PrefsGlobalChangesResources.Strings.LineNumberColumn;
            DescriptionColumnName = PrefsGlobalChangesResources.Strings.DescriptionColumn;
            CommentColumnName = PrefsGlobalChangesResources.Strings.CommentRoomColumn;

            btnSelectAll.Content = PrefsGlobalChangesResources.Strings.SelectAll;
            btnSelectNone.Content = PrefsGlobalChangesResources.Strings.SelectNone;
            // The column at index 2 is treated as the description column. lvLines_SizeChanged
            // skips it when summing widths and gives it the leftover space.
            m_oDescriptionCol = ((GridView)lvLines.View).Columns[2];
        }

        public void Initialize(string roomCommentName)
        {
            // An empty or null name leaves the resource-provided comment header in place, because
            // the setter ignores it.
            CommentColumnName = roomCommentName;
        }

        public void InitializeStyles(ResourceDictionary stylesFromStylesheet)
        {
            // Set this user control's internal control styles
            QandADisplay.InitializeStyles(stylesFromStylesheet);

            btnSelectAll.Style = UIHelper.GetStyle(StyleTarget.Button, "SelectAll", stylesFromStylesheet);
            btnSelectNone.Style = UIHelper.GetStyle(StyleTarget.Button, "SelectNone", stylesFromStylesheet);

            borderEdit.Style = UIHelper.GetStyle(StyleTarget.Border, "QandAEdit", stylesFromStylesheet);
            borderLines.Style = UIHelper.GetStyle(StyleTarget.Border, "QandALines", stylesFromStylesheet);

            lvLines.Style = UIHelper.GetStyle(StyleTarget.ListView, "QandALines", stylesFromStylesheet);
        }

        public string LineNumberColumnName
        {
            get { return (string)this.GetValue(LineNumberColumnNameProperty); }
            set 
            {
                // Ignoring null or empty values keeps the previous header text instead of blanking
                // the column.
                if (!String.IsNullOrEmpty(value))
                {
                    this.SetValue(LineNumberColumnNameProperty, value);
                }
            }
        }

        public string DescriptionColumnName
        {
            get {return (string)this.GetValue(DescriptionColumnNameProperty);}
            set 
            { 
                if (!String.IsNullOrEmpty(value))
                {
                    this.SetValue(DescriptionColumnNameProperty, value); 
                }
            }
        }

        public string CommentColumnName
        {
            get { return (string)this.GetValue(CommentColumnNameProperty); }
            set 
            {
                if (!String.IsNullOrEmpty(value))
                {
                    this.SetValue(CommentColumnNameProperty, value);
                }
            }
        }

        #region public methods
        public void UpdateGlobalChangeSelected(UserConfigurationChange configurationChange, GCLineItemCollection lineItems)
        {
            QandADisplay.QuestionText = configurationChange.Question;
            QandADisplay.AnswerText = configurationChange.Answer;
            QandADisplay.QAImagePath = configurationChange.ImagePath;

            // The list is bound to the same GCLineItem objects the parent window listens to, so
            // ticking a row here raises the property change that the window propagates to later
            // changes.
            lvLines.ItemsSource = lineItems;
        }
        #endregion public methods

        #region event handlers

        private void btnSelectAll_Click(object sender, RoutedEventArgs e)
        {
            UpdateCheckedStateForAll(true);
        }

        private void btnSelectNone_Click(object sender, RoutedEventArgs e)
        {
            UpdateCheckedStateForAll(false);
        }

        private void UpdateCheckedStateForAll(bool checkedState)
        {
            if (lvLines.Items != null)
            {
                foreach (var item in lvLines.Items)
                {
                    GCLineItem gcItem = (GCLineItem)item;
                    // Hidden rows keep their current state; only visible rows follow Select All or
                    // Select None.
                    if(gcItem.IsVisible == Visibility.Visible) gcItem.IsChecked = checkedState;
                }
            }
        }

        private void lvLines_KeyDown(object sender, System.Windows.Input.KeyEventArgs e)
        {
            //Check-mark clicked item when the return key is pressed.
            if (e.Key == Key.Return && lvLines.SelectedItem != null)
            {
                ToggleItemOrParent((GCLineItem)lvLines.SelectedItem);
            }
        }

        private void lvLines_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (m_oDescriptionCol == null) return;

            double nColumnsWidth = 0;
            foreach (GridViewColumn gvColumn in ((GridView)lvLines.View).Columns)
            {
                if (gvColumn != m_oDescriptionCol)
                {
                    nColumnsWidth += gvColumn.Width;
                }              
            }

            // Twice the scrollbar width is held back from the list's actual width. For example, a
            // width of 600 with a 17-pixel scrollbar leaves 566. With the other columns summing to
            // 230, 566 exceeds 250, so the description column becomes 336. If the space does not
            // exceed the other columns plus 20, the width is left unchanged.
            double nActualWidth = lvLines.ActualWidth - SystemParameters.VerticalScrollBarWidth*2;
            double nExtraBufferWidth = 20.0;

            if (nActualWidth > nColumnsWidth + nExtraBufferWidth)
            {
                m_oDescriptionCol.Width = nActualWidth - nColumnsWidth;
            }
        }

        private void lvLines_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            //Check-mark clicked item when when the row is clicked.
            GCLineItem gc = ((FrameworkElement)e.OriginalSource).DataContext as GCLineItem;
            // Clicks whose source is not bound to a GCLineItem, such as headers or empty space,
            // are ignored.
            if (gc != null)
            {
                ToggleItemOrParent(gc);
            }
        }

        private void ToggleItemOrParent(GCLineItem itemToToggle)
        {
            if (itemToToggle.IsVisible == System.Windows.Visibility.Visible)
            {
                //Simple toggle if visible
                itemToToggle.IsChecked = !itemToToggle.IsChecked;
            }
            else
            {
                //If one of a multiple, invisible lime, then find and check the line of the same lim with visible premodifier.
                foreach (GCLineItem item in lvLines.Items)
                {
                    // Only the first visible row with the same LineItemMasterID is toggled. If
                    // there is none, the click has no effect.
                    if (item.LineItemMasterID == itemToToggle.LineItemMasterID && item.IsVisible == System.Windows.Visibility.Visible)
                    {
                        item.IsChecked = !item.IsChecked;
                        break;
                    }
                }
            }
        }
        #endregion event handlers
     }
}
