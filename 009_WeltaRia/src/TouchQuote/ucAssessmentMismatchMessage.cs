// ucAssessmentMismatchMessage, used by ucLineNeedsAttentionInformation: one message of a line that needs attention, a
// row of the list, in the "AssessmentMismatchMessage" styles.
using System.Windows;
using System.Windows.Controls;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.TouchQuote
{
    internal class ucAssessmentMismatchMessage : UserControl
    {
        public ucAssessmentMismatchMessage(string Message, ResourceDictionary Styles)
        {
            TextBlock oText = new TextBlock { Text = Message, TextWrapping = TextWrapping.Wrap };
            oText.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "AssessmentMismatchMessage", Styles);
            Border oBorder = new Border { Child = oText };
            oBorder.Style = UIHelper.GetStyle(StyleTarget.Border, "AssessmentMismatchMessage", Styles);
            Content = oBorder;
        }
    }
}
