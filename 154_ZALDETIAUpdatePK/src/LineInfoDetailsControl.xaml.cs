/*
 * Displays one titled group of changes in a ListView whose columns depend on the detail type. The
 * constructor applies styles, creates every column object once in SetupColumns, then SetDetails
 * attaches the columns for the current type and binds the list. An expand toggle, visible only for
 * more than one item, switches between the full list and a one-line summary. Width changes resize
 * the columns to fill the list. Mouse-wheel and mouse-down events are re-raised on the host
 * LineInfoControl. LimitationTemplateSelector picks the icon cell template for limitation rows by
 * their level.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Threading;
using ZALDETIA.UpdatePKBusinessLogic;
using ZALDETIA.CommonLibrary;
using WeltaRia;
using ZALDETIA.GeneralUI;

namespace ZALDETIA.UpdatePK
{
    /// <summary>
    /// Interaction logic for LineInfoDetailsControl.xaml
    /// </summary>
    public partial class LineInfoDetailsControl : UserControl
    {
        #region Fields
        /// <summary>
        /// The parent control that receives the re-raised mouse events.
        /// </summary>
        private LineInfoControl m_oHost;
        private UpdatePKDetailTypes m_eType;
        private String m_sName;
        /// <summary>
        /// Holds the list passed in; SetDetails casts it to the list type that matches m_eType.
        /// </summary>
        private Object m_oChangeObject;
        private bool m_bExpanded;
        /// <summary>
        /// True only while the constructor runs, so toggle events fired during initialisation
        /// cannot change m_bExpanded.
        /// </summary>
        private bool m_bLoading;
        private bool m_bShowExtraPricingFields;

        private UpdatePKStyleDictionary m_dicStyles;

        #region Grid Columns
        /// <summary>
        /// Created once in SetupColumns and reused, so SetDetails can clear and re-add them without
        /// building new columns.
        /// </summary>
        GridViewColumn gvcNameColumn;
        GridViewColumn gvcOldValueColumn;
        GridViewColumn gvcNewValueColumn;
        GridViewColumn gvcPriceDifferenceColumn;
        GridViewColumn gvcIcon;
        GridViewColumn gvcMessage;
        GridViewColumn gvcErrorMessage;
        GridViewColumn gvcView;
        #endregion
        #endregion

        #region Constructors
        public LineInfoDetailsControl(UpdatePKDetailTypes type, string name, object changes, LineInfoControl host, UpdatePKStyleDictionary styles, bool ShowExtraPricingFields)
        {
            // Set before InitializeComponent so any Checked or Unchecked event raised while the
            // XAML loads is ignored.
            m_bLoading = true;
            InitializeComponent();

            m_bShowExtraPricingFields = ShowExtraPricingFields;

            m_dicStyles = styles;
            this.Style = m_dicStyles["DetailControl"];
            tbName.Style = m_dicStyles["LineNumberData"];
            tbSummary.Style = m_dicStyles["DetailText"];
            // These three styles are stored as dependency properties rather than plain fields, so
            // WPF bindings can use them.
            this.DataTextStyle = m_dicStyles["DetailDataText"];
            this.SoftLimitationStyle = m_dicStyles["SoftLimitation"];
            this.HardLimitationStyle = m_dicStyles["HardLimitation"];
            lvAttributeChanges.ItemContainerStyle = m_dicStyles["DetailListViewItem"];
            
            m_oHost = host;
            m_eType = type;
            m_sName = name;
            m_oChangeObject = changes;
            // Sections start expanded; SetDetails keeps this when there is at most one item.
            m_bExpanded = true;

            // Must run before SetDetails, which adds these column objects to the grid view;
            // otherwise null columns would be added.
            this.SetupColumns();

            this.SetDetails();
            m_bLoading = false;
        }
        #endregion

        #region Events
        /// <summary>
        /// Registered with no default metadata, so each property stays null until the constructor
        /// assigns it.
        /// </summary>
        public static readonly DependencyProperty DataTextStyleProperty = DependencyProperty.Register("DataTextStyle", typeof(System.Windows.Style), typeof(LineInfoDetailsControl));
        public static readonly DependencyProperty SoftLimitationStyleProperty = DependencyProperty.Register("SoftLimitationStyle", typeof(System.Windows.Style), typeof(LineInfoDetailsControl));
        public static readonly DependencyProperty HardLimitationStyleProperty = DependencyProperty.Register("HardLimitationStyle", typeof(System.Windows.Style), typeof(LineInfoDetailsControl));
        #endregion

        #region Properties
        public System.Windows.Style DataTextStyle
        {
            get { return (System.Windows.Style)GetValue(DataTextStyleProperty); }
            set { SetValue(DataTextStyleProperty, value); }
        }

        public System.Windows.Style HardLimitationStyle
        {
            get { return (System.Windows.Style)GetValue(HardLimitationStyleProperty); }
            set { SetValue(HardLimitationStyleProperty, value); }
        }

        public System.Windows.Style SoftLimitationStyle
        {
            get { return (System.Windows.Style)GetValue(SoftLimitationStyleProperty); }
            set { SetValue(SoftLimitationStyleProperty, value); }
        }

        #endregion

        #region Private Methods
        #region Columns
        private void SetupColumns()
        {
            this.gvcNameColumn = new GridViewColumn();
            this.gvcOldValueColumn = new GridViewColumn();
            this.gvcNewValueColumn = new GridViewColumn();
            this.gvcPriceDifferenceColumn = new GridViewColumn();

            // FindResource searches this control's resources and then its ancestors, and throws if
            // a key is missing; the as-cast yields null only when the resource is found but is not
            // a DataTemplate.
            gvcNameColumn.CellTemplate = this.FindResource("Name") as DataTemplate;
            gvcOldValueColumn.CellTemplate = this.FindResource("OldValue") as DataTemplate;
            gvcNewValueColumn.CellTemplate = this.FindResource("NewValue") as DataTemplate;
            gvcPriceDifferenceColumn.CellTemplate = this.FindResource("PriceDifference") as DataTemplate;

            gvcIcon = new GridViewColumn();
            gvcMessage = new GridViewColumn();

            // The icon column uses a selector instead of a fixed template, so soft and hard
            // limitations can each get their own icon.
            gvcIcon.CellTemplateSelector = new LimitationTemplateSelector();
            gvcMessage.CellTemplate = this.FindResource("Message") as DataTemplate;

            gvcErrorMessage = new GridViewColumn();
            gvcView = new GridViewColumn();

            gvcErrorMessage.CellTemplate = this.FindResource("ErrorMessage") as DataTemplate;
            gvcView.CellTemplate = this.FindResource("ViewError") as DataTemplate;
        }
        #endregion

        #region Details

        /// <summary>
        /// Clears the columns and rebuilds them, so calling this again does not duplicate them. The
        /// cast of m_oChangeObject must match m_eType or it throws InvalidCastException. Every type
        /// other than the four named ones is treated as Error.
        /// </summary>
        public void SetDetails()
        {
            gvAttributeChanges.Columns.Clear();
            // Counts the bound items so the summary text and the toggle visibility can be set
            // after the branch.
            int iItems = 0;
            tbName.Text = m_sName;

            if (m_eType == UpdatePKDetailTypes.AttributeChange ||
                m_eType == UpdatePKDetailTypes.PricingChange)
            {
                if (m_eType == UpdatePKDetailTypes.AttributeChange)
                {
                    List<AttributeChange> changes = (List<AttributeChange>)m_oChangeObject;
                    iItems = changes.Count();

                    lvAttributeChanges.ItemsSource = changes;

                    tbName.TextAlignment = TextAlignment.Right;
                    // The summary is the count followed by a resource string, e.g. 3 attribute
                    // changes give "3" plus the AttributeChanges text.
                    tbSummary.Text = iItems.ToString() + resources.Strings.AttributeChanges;
                }
                else
                {
                    List<UpdatePKChange> updatePKChanges = (List<UpdatePKChange>)m_oChangeObject;
                    iItems = updatePKChanges.Count();

                    lvAttributeChanges.ItemsSource = updatePKChanges;

                    tbSummary.Text = iItems.ToString() + resources.Strings.PricingChanges;
                }

                gvAttributeChanges.Columns.Add(gvcNameColumn);
                gvAttributeChanges.Columns.Add(gvcOldValueColumn);
                gvAttributeChanges.Columns.Add(gvcNewValueColumn);

                // Adds a fourth column only when the extra pricing fields are shown, matching the
                // header layout chosen in LineInfoControl.
                if (m_bShowExtraPricingFields)
                {
                    gvAttributeChanges.Columns.Add(gvcPriceDifferenceColumn);
                }
            }
            else if (m_eType == UpdatePKDetailTypes.PromotionChange)
            {
                List<UpdatePKPromotionsChange> changes = (List<UpdatePKPromotionsChange>)m_oChangeObject;
                iItems = changes.Count();

                lvAttributeChanges.ItemsSource = changes;

                gvAttributeChanges.Columns.Add(gvcMessage);
            }
            else if (m_eType == UpdatePKDetailTypes.Limitation)
            {
                List<LimitationForUpdatePK> limitations = (List<LimitationForUpdatePK>)m_oChangeObject;
                iItems = limitations.Count();

                lvAttributeChanges.ItemsSource = limitations;

                tbSummary.Text = iItems.ToString() + resources.Strings.LimitationSummary;

                // Limitations get an icon column before the message; promotions use only the
                // message column.
                gvAttributeChanges.Columns.Add(gvcIcon);
                gvAttributeChanges.Columns.Add(gvcMessage);
            }
            else // Type Error
            {
                List<UpdatePKError> errors = (List<UpdatePKError>)m_oChangeObject;
                iItems = errors.Count();

                lvAttributeChanges.ItemsSource = errors;

                tbSummary.Text = iItems.ToString() + resources.Strings.ErrorsSummary;

                gvAttributeChanges.Columns.Add(gvcErrorMessage);
                gvAttributeChanges.Columns.Add(gvcView);
            }

            // The toggle is shown only for two or more items, e.g. 3 errors show it while 1 error
            // hides it.
            if (iItems > 1)
            {
                butExpandCollapse.Visibility = Visibility.Visible;
            }
            else
            {
                butExpandCollapse.Visibility = Visibility.Hidden;
                // Forced expanded so a single row is listed rather than hidden behind a summary
                // that the user could not expand.
                m_bExpanded = true;
            }

            SetExpandCollapse();
        }
        #endregion

        /// <summary>
        /// Exactly one of the summary and the list is visible; Collapsed removes the hidden one
        /// from the layout.
        /// </summary>
        private void SetExpandCollapse()
        {
            if (m_bExpanded)
            {
                tbSummary.Visibility = Visibility.Collapsed;
                lvAttributeChanges.Visibility = Visibility.Visible;
            }
            else
            {
                tbSummary.Visibility = Visibility.Visible;
                lvAttributeChanges.Visibility = Visibility.Collapsed;
            }
        }
        #endregion

        #region Events
        private void butExpandCollapse_CheckedOrUnchecked(object sender, RoutedEventArgs e)
        {
            // Ignores toggle events raised while the constructor is still running.
            if (!m_bLoading)
            {
                m_bExpanded = this.butExpandCollapse.IsChecked.Value;
                SetExpandCollapse();
            }
        }

        private void butView_Click(object sender, RoutedEventArgs e)
        {
            // The clicked button's Tag, converted to text, is the message shown in a modal dialog.
            FormViewMessage formMassage = new FormViewMessage(((Button)e.Source).Tag.ToString());
            formMassage.ShowDialog();
        }

        private void lvAttributeChanges_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (e.WidthChanged)
            {
                // Measures the ListView's first visual child, which is a Decorator under the
                // default template; if it is not one, the columns keep their current widths.
                var border = VisualTreeHelper.GetChild(lvAttributeChanges, 0) as Decorator;
                if (border != null)
                {
                    double fActualWidth = border.ActualWidth;

                    switch (m_eType)
                    {
                        case UpdatePKDetailTypes.AttributeChange:
                        case UpdatePKDetailTypes.PricingChange:
                            {
                                // Splits the width evenly, e.g. 600 gives 150 per column with the
                                // price-difference column and 200 per column without it.
                                if (m_bShowExtraPricingFields)
                                {
                                    gvcNameColumn.Width = fActualWidth / 4.0;
                                    gvcOldValueColumn.Width = fActualWidth / 4.0;
                                    gvcNewValueColumn.Width = fActualWidth / 4.0;
                                    gvcPriceDifferenceColumn.Width = fActualWidth / 4.0;
                                }
                                else
                                {
                                    gvcNameColumn.Width = fActualWidth / 3.0;
                                    gvcOldValueColumn.Width = fActualWidth / 3.0;
                                    gvcNewValueColumn.Width = fActualWidth / 3.0;
                                }
                            }
                            break;
                        case UpdatePKDetailTypes.PromotionChange:
                        case UpdatePKDetailTypes.Limitation:
                            {
                                // The icon column is fixed at 30; the message takes the rest, e.g.
                                // 600 leaves 570, and at 30 or less NaN makes the column size to
                                // its content.
                                gvcIcon.Width = 30.0;
                                if (fActualWidth > 30.0)
                                {
                                    gvcMessage.Width = fActualWidth - 30.0;
                                }
                                else
                                {
                                    gvcMessage.Width = double.NaN;
                                }
                            }
                            break;
                        case UpdatePKDetailTypes.Error:
                            {
                                // The view column is fixed at 85; e.g. 600 leaves 515 for the
                                // message, otherwise the message column auto-sizes.
                                gvcView.Width = 85.0;
                                if (fActualWidth > 85.0)
                                {
                                    gvcErrorMessage.Width = fActualWidth - 85.0;
                                }
                                else
                                {
                                    gvcErrorMessage.Width = double.NaN;
                                }
                            }
                            break;
                    }
                }
            }
        }

        private void lvAttributeChanges_PreviewMouseWheel(object sender, MouseWheelEventArgs e)
        {
            if (!e.Handled)
            {
                // Marking the event handled stops the inner list from consuming the wheel, and a
                // new MouseWheel event is raised on the host so it travels from there instead.
                e.Handled = true;
                MouseWheelEventArgs mouseWheelEventArgs = new MouseWheelEventArgs(e.MouseDevice, e.Timestamp, e.Delta);
                    mouseWheelEventArgs.RoutedEvent = UIElement.MouseWheelEvent;
                mouseWheelEventArgs.Source = sender;
                m_oHost.RaiseEvent(mouseWheelEventArgs);
            }
        }

        private void lvAttributeChanges_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            // Unlike the wheel handler, this leaves the original event unhandled, so the list
            // still processes the click, and also raises a copy as MouseDown on the host.
            if (!e.Handled)
            {
                MouseButtonEventArgs mouseButtonEventArgs = new MouseButtonEventArgs(e.MouseDevice, e.Timestamp, e.ChangedButton);
                    mouseButtonEventArgs.RoutedEvent = UIElement.MouseDownEvent;
                mouseButtonEventArgs.Source = sender;
                m_oHost.RaiseEvent(mouseButtonEventArgs);
            }
        }

        #endregion
    }

    #region Template Selector
    internal class LimitationTemplateSelector : DataTemplateSelector
    {
        #region Overrides

        /// <summary>
        /// Returns null for null or non-limitation items; for a limitation, any level other than
        /// SoftLimitation gets the HardLimitation template.
        /// </summary>
        public override DataTemplate SelectTemplate(object item, DependencyObject container)
        {
            DataTemplate dataTemplate = null;
            FrameworkElement element = container as FrameworkElement;

            if (item != null && item is LimitationForUpdatePK)
            {
                if ((item as LimitationForUpdatePK).LimitationLevel == LimitationLevels.SoftLimitation)
                {
                    // The template is looked up from the cell container upward, so the keys must
                    // be reachable in that container's resource chain.
                    dataTemplate = element.FindResource("SoftLimitation") as DataTemplate;
                }
                else
                {
                    dataTemplate = element.FindResource("HardLimitation") as DataTemplate;
                }
            }

            return dataTemplate;
        }

        #endregion
    }
    #endregion
}
