// ucGlobalChangeResults, used by FormTouchQuoteAssessments after the cross-line changes of an edited assessment line:
// tells which lines the changes left invalid (critical results), one row per line with its number and description, in
// the "LineMessages" styles of the lines-need-attention list; closed by its button or a click outside.
using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;

namespace WeltaRia.TouchQuote
{
    internal class ucGlobalChangeResults : UserControl, IModalUserControl
    {
        private bool FormIsFinished;

        public ucGlobalChangeResults(ResourceDictionary Styles, clsQuotation Quote, List<Guid> LinesWithCriticalResults, System.Windows.Window Owner)
        {
            ResetEvent = new ManualResetEvent(false);
            Style = UIHelper.GetStyle(StyleTarget.User_Control, "LineMessages", Styles);

            DockPanel oMain = new DockPanel();
            DockPanel oHeader = new DockPanel();
            DockPanel.SetDock(oHeader, Dock.Top);
            AssessmentButton btnClose = new AssessmentButton { Style = UIHelper.GetStyle(StyleTarget.Button, "XClose", Styles) };
            btnClose.Click += (s, e) => Close();
            DockPanel.SetDock(btnClose, Dock.Right);
            oHeader.Children.Add(btnClose);
            oHeader.Children.Add(new TextBlock { Text = CenterpointResources.Strings.TQ4WinLineMessageConfigurationIsInvalid, Style = UIHelper.GetStyle(StyleTarget.TextBlock, "LineMessagesHeader", Styles) });
            oMain.Children.Add(new Border { Child = oHeader, Style = UIHelper.GetStyle(StyleTarget.Border, "LineMessagesHeader", Styles) });

            StackPanel spList = new StackPanel();
            foreach (Guid limID in LinesWithCriticalResults)
            {
                clsLineItemMaster oLIM = Quote.GetLineItemMaster(limID);
                // A line the quote no longer holds is left out.
                if (oLIM != null)
                    spList.Children.Add(new ucAssessmentMismatchMessage(string.Format("{0}: {1}", oLIM.NumberForDisplay, oLIM.Description), Styles));
            }
            oMain.Children.Add(new ScrollViewer { Content = spList, VerticalScrollBarVisibility = ScrollBarVisibility.Auto });
            Content = oMain;
        }

        public ManualResetEvent ResetEvent { get; private set; }

        public double? ExpandToHeightWidthRatio { get { return null; } }

        public void HandleClickOutsideBounds()
        {
            Close();
        }

        private void Close()
        {
            if (!FormIsFinished)
            {
                FormIsFinished = true;
                ResetEvent.Set();
            }
        }
    }
}
