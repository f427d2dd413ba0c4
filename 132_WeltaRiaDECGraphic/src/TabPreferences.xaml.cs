/*
 * Shows two preference dictionaries in a sortable list view inside a configurator tab. The
 * constructor applies optional styles and binds lvDetail to a PreferencesTabPieceOfInfoList. It
 * also stores the dictionaries, display parameters, app config and app prefs, which Refresh later
 * passes to BusinessLogicQandA.RefreshPreferenceDisplay together with that list. The
 * hide-preferences check box is copied to and from the shared ApplicationPrefs object. The
 * UserSettingUI flag stops the code's own changes to the check box from starting a refresh.
 * Clicking a column header sorts by that column's Tag and draws a triangle adorner that shows the
 * direction.
 */
using System;
using Geometry = System.Windows.Media.Geometry;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using System.Xml.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using WeltaRia.UI;
using WeltaRia.DEC;
using WeltaRia.BusinessLogic;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.Data;
using WeltaRia.DECGraphic.DecGraphicResources;
 
namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for TabPreferences.xaml
    /// </summary>
    public partial class TabPreferences : System.Windows.Controls.UserControl, IUXConfiguratorTab
    {
      #region Private Fields

      /// <summary>
      /// Keyed by string; set by the constructor or SetPreferences and read again on each Refresh.
      /// </summary>
      private IDictionary<string, clsPreferences> m_oDimensionPreferences;
      private IDictionary<string, clsPreferences> m_oNonDimensionPreferences;
      private NumericDisplayParameters m_oNumericDisplayParameters;
      private ParadigmPlusAppConfig m_oAppConfig;
      private ApplicationPrefs m_oAppPrefs;
      /// <summary>
      /// Always the inverse of the check box, recomputed at the start of each Refresh before it is
      /// used.
      /// </summary>
      private bool ShowQuestionsThatDoNotApply = false;

      /// <summary>
      /// For grid view sorting.
      /// </summary>
      private GridViewColumnHeader _CurSortCol = null;

      /// <summary>
      /// For grid view sorting.
      /// </summary>
      private SortAdorner _CurAdorner = null;

       /// <summary>
       /// The constructor binds this same instance as lvDetail.ItemsSource, and Refresh hands it to
       /// RefreshPreferenceDisplay; assigning a new collection to the field later would not reach
       /// the list view.
       /// </summary>
       private PreferencesTabPieceOfInfoList m_oPreferencesInfo;

        #endregion

        #region Public Properties

        public AWindowGroup WindowGroup { get; set; }
        public IAppDataAccess AppDataAccess { get; set; }
        /// <summary>
        /// False while the code itself sets the check box, so the Checked/Unchecked handler skips
        /// Refresh; it is first set true at the end of the constructor.
        /// </summary>
        private Boolean UserSettingUI { get; set; }
      
        #region IToExtend Members
        #endregion
   
      #endregion

        #region Public Methods

        /// <summary>
        /// Replaces the dictionaries without refreshing, so the list keeps showing the old data
        /// until Refresh runs.
        /// </summary>
        public void SetPreferences(IDictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences> DimensionPreferences, IDictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences> NonDimensionPreferences)
        {
            m_oDimensionPreferences = DimensionPreferences;
            m_oNonDimensionPreferences = NonDimensionPreferences;
        }

        public void UpdateConfiguratorPreferences()
        {
            // Copies the check box state back into the ApplicationPrefs object the constructor
            // received, so the owner of that object sees the change.
            m_oAppPrefs.HidePreferencesThatDoNotApply = this.chkHidePreferencesThatDoNotApply.IsChecked.Value;
        }

      public void UpdateFromConfiguratorPreferences()
      {
         // Cleared first so that setting IsChecked below does not start Refresh through the check
         // box handler; set again afterwards so that user clicks refresh once more.
         UserSettingUI = false;
         this.chkHidePreferencesThatDoNotApply.IsChecked = m_oAppPrefs.HidePreferencesThatDoNotApply;
         UserSettingUI = true;
      }

      #endregion

      #region Constructor

      public TabPreferences(AWindowGroup WindowGroup,
                                 IAppDataAccess AppDataAccess,
                                 ParadigmPlusAppConfig ConfiguratorConfiguration,
                                 IDictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences> DimensionPreferences,
                                 IDictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences> NonDimensionPreferences,
                                 NumericDisplayParameters NumericDisplayParameters,
                                 ApplicationPrefs AppPrefs,
                                 ResourceDictionary Styles)
      {
         InitializeComponent();
         // Styles is optional; when it is null, the control keeps its XAML styling.
         if (Styles != null)
         {
            SetStyles(Styles);
         }  

         m_oPreferencesInfo = new PreferencesTabPieceOfInfoList();
         lvDetail.ItemsSource = m_oPreferencesInfo;
         
         this.WindowGroup = WindowGroup;
         this.AppDataAccess = AppDataAccess;
         m_oDimensionPreferences = DimensionPreferences;
         m_oNonDimensionPreferences = NonDimensionPreferences;
         m_oNumericDisplayParameters = NumericDisplayParameters;
         m_oAppConfig = ConfiguratorConfiguration;
         m_oAppPrefs = AppPrefs;
         // The check box is loaded from AppPrefs only when the configurator is not always
         // maximized; otherwise it keeps its XAML state.
         if (ConfiguratorConfiguration.AlwaysMaximizeConfigurator == false)
            chkHidePreferencesThatDoNotApply.IsChecked = AppPrefs.HidePreferencesThatDoNotApply;
         // Enabled last, so the IsChecked assignment above cannot run Refresh before every field
         // is set.
         UserSettingUI = true;
      }
      #endregion

      #region IUxConfiguratorTab implementation

      public void Destroy()
      {  }

      public void Refresh()
      {
            // Example: a checked box gives false here, so preferences that do not apply are left
            // out of the list.
            ShowQuestionsThatDoNotApply = !chkHidePreferencesThatDoNotApply.IsChecked.Value;
            BusinessLogicQandA.RefreshPreferenceDisplay(m_oPreferencesInfo, m_oNonDimensionPreferences, m_oDimensionPreferences, ShowQuestionsThatDoNotApply, this.WindowGroup, m_oAppConfig, m_oNumericDisplayParameters, false);
      }

      #endregion

      #region Grid View Sorting

      /// <summary>
      /// Column sorting
      /// </summary>
      private void GridViewColumnHeader_Click(object sender, RoutedEventArgs e)
      {
         GridViewColumnHeader column = (sender as GridViewColumnHeader);
         string sortBy = column.Tag as string;
         // Removes the previous column's arrow and sort before adding the new ones, so only one
         // column sorts at a time.
         if (_CurSortCol != null)
         {
            AdornerLayer.GetAdornerLayer(_CurSortCol).Remove(_CurAdorner);
            lvDetail.Items.SortDescriptions.Clear();
         }

         ListSortDirection newDir = ListSortDirection.Ascending;
         // Clicking the column that is already ascending switches it to descending; any other
         // click, including on a descending column, gives ascending.
         if (_CurSortCol == column && _CurAdorner.Direction == newDir)
            newDir = ListSortDirection.Descending;

         _CurSortCol = column;
         _CurAdorner = new SortAdorner(_CurSortCol, newDir);
         AdornerLayer.GetAdornerLayer(_CurSortCol).Add(_CurAdorner);
         // The header's Tag names the item property to sort on.
         lvDetail.Items.SortDescriptions.Add(new SortDescription(sortBy, newDir));
      }

      /// <summary>
      /// Draws a small black triangle near the right edge of a column header to show the sort
      /// direction held in Direction.
      /// </summary>
      public class SortAdorner : Adorner
      {
         /// <summary>
         /// A triangle 10 wide and 5 high pointing down; _DescGeometry is the same shape pointing
         /// up.
         /// </summary>
         private static readonly Geometry _AscGeometry =
                 Geometry.Parse("M 0,0 L 10,0 L 5,5 Z");

         private static readonly Geometry _DescGeometry =
             Geometry.Parse("M 0,5 L 10,5 L 5,0 Z");

         public ListSortDirection Direction { get; private set; }

         public SortAdorner(UIElement element, ListSortDirection dir)
            : base(element)
         {
            this.Direction = dir;
         }

         protected override void OnRender(DrawingContext drawingContext)
         {
            base.OnRender(drawingContext);
            // Headers narrower than 20 units get no arrow.
            if (this.AdornedElement.RenderSize.Width < 20)
               return;

            // Puts the triangle 15 units in from the right edge and centres it vertically: a 100
            // by 25 header draws it from (85, 10).
            TranslateTransform transform = new TranslateTransform
                (
                    this.AdornedElement.RenderSize.Width - 15,
                    (this.AdornedElement.RenderSize.Height - 5) / 2
                );

            // The transform is pushed only for this draw and popped straight after, so later
            // drawing is not shifted.
            drawingContext.PushTransform(transform);
            drawingContext.DrawGeometry(Brushes.Black, null, Direction == ListSortDirection.Ascending ? _AscGeometry : _DescGeometry);
            drawingContext.Pop();
         }
      }

      #endregion

        private void chkHidePreferencesThatDoNotApply_CheckedOrUnchecked(object sender, RoutedEventArgs e)
        {
            // Skipped while the code itself sets the check box, so only user clicks refresh the
            // list.
            if (UserSettingUI == true)
                Refresh();
        }

      #region Dependency Properties
      /// <summary>
      /// Styles that XAML can bind for the data and header text; SetStyles fills them and
      /// ClearStyles resets them.
      /// </summary>
      public static readonly System.Windows.DependencyProperty DataTextStyleProperty =
     System.Windows.DependencyProperty.Register("DataTextStyle", typeof(System.Windows.Style),
     typeof(TabPreferences));

      public static readonly System.Windows.DependencyProperty HeaderTextStyleProperty =
     System.Windows.DependencyProperty.Register("HeaderTextStyle", typeof(System.Windows.Style),
     typeof(TabPreferences));

      public System.Windows.Style DataTextStyle
      {
         get { return (System.Windows.Style)GetValue(DataTextStyleProperty); }
         set { SetValue(DataTextStyleProperty, value); }
      }

      public System.Windows.Style HeaderTextStyle
      {
         get { return (System.Windows.Style)GetValue(HeaderTextStyleProperty); }
         set { SetValue(HeaderTextStyleProperty, value); }
      }

      #endregion

      /// <summary>
      /// Each style is looked up in Styles by target kind and key; ClearStyles resets the same five
      /// targets to null.
      /// </summary>
      public void SetStyles(ResourceDictionary Styles)
      {
         this.Style = UIHelper.GetStyle(StyleTarget.ConfiguratorTab, "PreferencesTab", Styles);
         this.DataTextStyle = UIHelper.GetStyle(StyleTarget.TextBlock, "PreferencesTextData", Styles);
         this.HeaderTextStyle = UIHelper.GetStyle(StyleTarget.TextBlock, "PreferencesTextHeader", Styles);
         lvDetail.ItemContainerStyle = UIHelper.GetStyle(StyleTarget.ListViewItem, "PreferencesDetailItems", Styles);
         this.gvPreferencesDetail.ColumnHeaderContainerStyle = UIHelper.GetStyle(StyleTarget.ColumnHeader, "PreferencesDetail", Styles);
      }

      public void ClearStyles()
      {
         this.Style = null;
         this.DataTextStyle = null;
         this.HeaderTextStyle = null;
         lvDetail.ItemContainerStyle = null;
         this.gvPreferencesDetail.ColumnHeaderContainerStyle = null;
      }

      private void lvDetailText_ToolTipOpening(object sender,
                                          System.Windows.Controls.ToolTipEventArgs e)
      {
         // The sender is cast with as, so the shared helper receives null for any sender that is
         // not a TextBlock.
         UIHelper.TextBlock_ToolTipOpening(sender as System.Windows.Controls.TextBlock, e);
      }
   }
}
