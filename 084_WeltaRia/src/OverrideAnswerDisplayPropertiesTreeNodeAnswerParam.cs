/*
 * Pairs an answer tree node with its original marketing text and an override object. The
 * constructor copies the marketing list, so later changes to the caller's list do not reach
 * OriginalMarketingText; passing a null list throws.
 */
using System.Collections.Generic;

namespace WeltaRia
{
    public class OverrideAnswerDisplayPropertiesTreeNodeAnswerParam
    {
        public OverrideAnswerDisplayPropertiesTreeNodeAnswerParam(WeltaRia.Data.TreeNode oTreeNode, List<string> lMarketingText, OverriddenAnswerDisplayProperties oProperties)
        {
            AnswerTreeNode = oTreeNode;
            OriginalMarketingText = new List<string>(lMarketingText);
            OverriddenAnswerDisplayProperties = oProperties;
        }
        public WeltaRia.Data.TreeNode AnswerTreeNode { get; private set; }

        public List<string> OriginalMarketingText { get; private set; }

        public OverriddenAnswerDisplayProperties OverriddenAnswerDisplayProperties { get; set; }
    }
}
