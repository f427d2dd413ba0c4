/*
 * Modal user control that lists a line's attention messages, one ucAssessmentMismatchMessage per
 * string, inside a styled touch scroll viewer. Closing it, through the close button or a click
 * outside its bounds, sets ResetEvent once. Outside clicks count only after the control has been
 * laid out.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI;
using System.Collections.Generic;
using System.Threading;
using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.TouchQuote
{
    /// <summary>
    /// Interaction logic for ucLineNeedsAttentionInformation.xaml
    /// </summary>
    internal partial class ucLineNeedsAttentionInformation : UserControl, IModalUserControl
    {
        private bool FormIsFinished;
        private bool m_bLayoutUpdated;

        public ucLineNeedsAttentionInformation(List<string> Messages, ResourceDictionary Styles, bool InTouchMode)
        {
            this.InitializeComponent();

            //Element must start out off the display, so put it there.
            grdMain.Children.Remove(spList);
            scrollList.SetScrollViewerContent(spList);

            // Created unsignaled, and set only when the control is closed.
            ResetEvent = new ManualResetEvent(false);

            this.Style = UIHelper.GetStyle(StyleTarget.User_Control, "LineMessages", Styles);
            tbHeader.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "LineMessagesHeader", Styles);
            brdHeader.Style = UIHelper.GetStyle(StyleTarget.Border, "LineMessagesHeader", Styles);
            imgHeader.Style = UIHelper.GetStyle(StyleTarget.Image, "LineMessagesHeader", Styles);
            scrollList.Initialize(UIHelper.GetStyle(StyleTarget.User_Control, "TouchScrollViewerInlineLineMessages", Styles), InTouchMode);
            btnClose.Style = UIHelper.GetStyle(StyleTarget.Button, "XClose", Styles);

            foreach (string message in Messages)
            {
                spList.Children.Add(new ucAssessmentMismatchMessage(message, Styles));
            }
        }

        public ManualResetEvent ResetEvent { get; private set;}

        public double? ExpandToHeightWidthRatio
        {
            get
            {
                return null;
            }
        }

        private void btnClose_Click(object sender, RoutedEventArgs e)
        {
            // FormIsFinished makes closing one-shot, so repeated button or outside clicks set the
            // event only once.
            if (!FormIsFinished)
            {
                FormIsFinished = true;
                ResetEvent.Set();
            }
        }

        public void HandleClickOutsideBounds()
        {
            // Outside clicks before the first LayoutUpdated are ignored. Afterwards they close the
            // control like the button, passing nulls that the handler does not read.
            if (m_bLayoutUpdated)
                btnClose_Click(null, null);
        }

        private void UserControl_LayoutUpdated(object sender, System.EventArgs e)
        {
            m_bLayoutUpdated = true;
        }
    }
}
