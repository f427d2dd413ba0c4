/*
 * Each generated child container is a RuleViewItem, so every nested item in the tree can report
 * its depth through Level.
 */
using System.Windows;
using System.Windows.Controls;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    public class RuleViewItem : TreeViewItem
    {
        /// <summary>
        /// A value of -1 means the depth is not yet computed; Level stores the result on its first
        /// read.
        /// </summary>
        private int _level = -1;

        static RuleViewItem()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(RuleViewItem), new FrameworkPropertyMetadata(typeof(RuleViewItem)));
        }

        public int Level
        {
            get
            {
                if (_level == -1)
                {
                    RuleViewItem parent = ItemsControl.ItemsControlFromItemContainer(this) as RuleViewItem;
                    // A root item's owner is not a RuleViewItem, so it gets 0. Its child gets 1,
                    // and a grandchild gets 2.
                    _level = (parent != null) ? parent.Level + 1 : 0;
                }
                return _level;
            }
        }

        protected override DependencyObject GetContainerForItemOverride()
        {
            return new RuleViewItem();
        }

        protected override bool IsItemItsOwnContainerOverride(object item)
        {
            return (item is RuleViewItem);
        }
    }
}
