/*
 * Shows limitation messages as a vertical list of MessageControlWPF children, reusing them across
 * refreshes instead of rebuilding them. RefreshMessages binds the first N children to the new
 * messages, adds any missing ones with the cached styles, and collapses the rest. SetStyles caches
 * styles for children created later and restyles the existing ones. A left click on a child
 * selects only that child and, outside preview mode, raises LimitationDoubleClick with its
 * message. ForPreviewOnly drops tooltips, click handlers and most styles.
 */
using System;
using System.Collections;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DECGraphic
{
    public partial class MessagesControlWPF : UserControl
    {
        #region Events

        public event MessageEventHandlerWPF LimitationDoubleClick;
        #endregion

        #region Properties

        /// <summary>
        /// Set this before the first refresh and before SetStyles. Handlers and styles are chosen
        /// when children are created or styles are cached, and changing the flag later does not
        /// revisit them.
        /// </summary>
        public bool ForPreviewOnly { get; set; }
        #endregion

        #region Member variables
        
        Style m_oImageBorderStyle;
        Style m_oImageStyle;
        Style m_oMessageTextBorderStyle;
        Style m_oMessageTextStyle;
        #endregion

        #region Constructor
        public MessagesControlWPF()
        {
            InitializeComponent();
            gbMessages.Header = DecGraphicResources.Strings.Messages;
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Every entry must be a Limitations, or the cast throws. Example: with 5 children and 3
        /// messages, children 0 to 2 are rebound and 3 to 4 are collapsed; with 2 children and 4
        /// messages, two children are appended.
        /// </summary>
        public void RefreshMessages(ArrayList NewMessages)
        {
            bool bShowDoubleClickMessage = false;
            MessageControlWPF oMessageControl;

            int iCount = NewMessages.Count;
            if(ForPreviewOnly)
            {
                // In preview mode an empty list hides the whole control and removes all children.
                if (iCount == 0)
                {
                    this.spMessages.Children.Clear();
                    this.Visibility = Visibility.Collapsed;
                }
                else
                {
                    this.gbMessages.Header = null;
                    this.gbMessages.BorderThickness = new Thickness(0, 0, 0, 0);
                    this.Visibility = Visibility.Visible;
                }
            }
            for (int iPos = 0; iPos < iCount; iPos++)
            {

                // Existing children are reused by position, and only the shortfall is created.
                if (iPos < this.spMessages.Children.Count)
                {
                    oMessageControl = (MessageControlWPF)this.spMessages.Children[iPos];
                }
                else
                {
                    oMessageControl = new MessageControlWPF();

                    if (!ForPreviewOnly)
                    {
                        // Handlers are attached only at creation, so preview children never get
                        // tooltips or click events.
                        oMessageControl.ToolTipOpening += oMessageControl_ToolTipOpening;
                        oMessageControl.MessageSelected += oMessageControl_MessageSelected;
                        oMessageControl.MessageClicked += oMessageControl_MessageDoubleClicked;
                    }
                    oMessageControl.SetStyles(m_oImageBorderStyle, m_oImageStyle,
                                              m_oMessageTextBorderStyle, m_oMessageTextStyle);

                    // Only a newly created child at position 0 is marked as top, and reused
                    // children keep their original flag.
                    oMessageControl.IsTopMessage = (iPos == 0);

                    this.spMessages.Children.Add(oMessageControl);
                }

                Limitations oMessage = (Limitations)NewMessages[iPos];

                string sTooltip = String.Empty;


                // Defined and Recommendation levels always get a tooltip. Other levels get one
                // only when ReferenceToSource is one of the five listed types; otherwise the
                // tooltip stays empty.
                if (oMessage.LimitationLevel == LimitationLevels.LimitationDefined)
                {
                    sTooltip = DecGraphicResources.Strings.DoubleClickUnitIsCompleteMessage;
                    bShowDoubleClickMessage = true;
                }
                else if (oMessage.LimitationLevel == LimitationLevels.Recommendation)
                {
                    sTooltip = DecGraphicResources.Strings.DoubleClickAssessmentMullMessage;
                    bShowDoubleClickMessage = true;
                }
                else
                {
                    if (oMessage.ReferenceToSource != null)
                    {
                        if (oMessage.ReferenceToSource is Dimension ||
                            oMessage.ReferenceToSource is Question ||
                            oMessage.ReferenceToSource is Mull ||
                            oMessage.ReferenceToSource is AGrilleApp ||
                            oMessage.ReferenceToSource is AGrillePattern)
                        {
                            sTooltip = DecGraphicResources.Strings.DoubleClickMessageToJumpToTheLimitation;
                            bShowDoubleClickMessage = true;
                        }
                    }
                }

                if (!ForPreviewOnly)
                {
                    oMessageControl.ToolTip = sTooltip;
                }
                // Selection is cleared on every refresh, so a rebound child never shows the
                // previous message's highlight.
                oMessageControl.IsSelected = false;
                oMessageControl.Message = oMessage;
                oMessageControl.Visibility = Visibility.Visible;
            }

            // The container tooltip appears when any message offered a double-click action, and
            // never in preview mode.
            this.ToolTip = ((bShowDoubleClickMessage && !ForPreviewOnly)
                                ? DecGraphicResources.Strings.DoubleClickContainerToJumpToTheLimitation
                                : null);
            // Children beyond the new count are hidden instead of removed, so a later, longer list
            // can reuse them.
            for (int iPos = iCount; iPos < spMessages.Children.Count; iPos++)
            {
                oMessageControl = (MessageControlWPF)spMessages.Children[iPos];
                oMessageControl.IsSelected = false;
                oMessageControl.Visibility = Visibility.Collapsed;
            }
        }
        #endregion

        #region Event Handlers

        void oMessageControl_ToolTipOpening(object sender, ToolTipEventArgs e)
        {
            // An empty tooltip is marked handled so that no blank tooltip pops up.
            if (string.IsNullOrEmpty((string)((MessageControlWPF)sender).ToolTip))
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// This is wired to MessageClicked, which a single left click raises right after
        /// MessageSelected.
        /// </summary>
        void oMessageControl_MessageDoubleClicked(MessageControlWPF MessageSource)
        {
            SelectMessage(MessageSource);

            if (LimitationDoubleClick != null && !ForPreviewOnly)
            {
                LimitationDoubleClick(MessageSource.Message);
            }
        }

        void oMessageControl_MessageSelected(MessageControlWPF MessageSource)
        {
            SelectMessage(MessageSource);
        }

        /// <summary>
        /// Each child is compared by reference with the source, so at most one stays selected.
        /// </summary>
        void SelectMessage(MessageControlWPF MessageSource)
        {
            foreach (MessageControlWPF oControl in spMessages.Children)
            {
                oControl.IsSelected = ( ((MessageControlWPF)oControl) == MessageSource );
            }
        }
        #endregion

        /// <summary>
        /// In preview mode only the text style is looked up; the image, image border and text
        /// border styles stay null.
        /// </summary>
        public void SetStyles(ResourceDictionary Styles)
        {
            //if set on control to null, there is no border and the text block stretches all the way to the left border instead of next to the image.
            //This is expected behaviour (for now)

            m_oImageBorderStyle = (ForPreviewOnly) ? null : UIHelper.GetStyle(StyleTarget.Border,"LimitationMessageImage",Styles);
            m_oImageStyle = ( ForPreviewOnly ? null : UIHelper.GetStyle(StyleTarget.Image,"LimitationMessage",Styles));

            m_oMessageTextBorderStyle = ( ForPreviewOnly ? null : UIHelper.GetStyle(StyleTarget.Border,"LimitationMessageText",Styles));
            m_oMessageTextStyle = UIHelper.GetStyle(StyleTarget.TextBlock,"LimitationMessage",Styles);


            // Existing children are restyled at once, and new ones pick up the cached fields when
            // they are created.
            foreach (MessageControlWPF oMessageControl in spMessages.Children)
            {
                oMessageControl.SetStyles(m_oImageBorderStyle,m_oImageStyle,m_oMessageTextBorderStyle,m_oMessageTextStyle);
            }
        }

        public void ClearStyles()
        {
            m_oImageBorderStyle = null;
            m_oImageStyle = null;
            m_oMessageTextBorderStyle = null;
            m_oMessageTextStyle = null;


            foreach (MessageControlWPF oMessageControl in spMessages.Children)
            {
                oMessageControl.SetStyles(null, null,
                                          null, null);
            }    
        }

        void ScrollViewer_PreviewMouseWheel(object sender, MouseWheelEventArgs e)
        {
            // In preview mode the wheel event is swallowed and raised again as MouseWheel on the
            // sender's parent, so an outer scroller moves instead. That parent must be a
            // UIElement.
            if (ForPreviewOnly)
            {
                e.Handled = true;
                MouseWheelEventArgs eventArg = new MouseWheelEventArgs(e.MouseDevice, e.Timestamp, e.Delta);
                eventArg.RoutedEvent = UIElement.MouseWheelEvent;
                eventArg.Source = sender;

                ((UIElement)((Control)sender).Parent).RaiseEvent(eventArg);

            }
        }

    }
}
