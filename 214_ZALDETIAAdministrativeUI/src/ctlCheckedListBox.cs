/*
 * Keeps a "check all" box in step with a CheckedListBox: Checked when all items are checked,
 * Unchecked when none are, and Indeterminate for a mix. Every method that changes the items calls
 * RefreshCheckAll afterwards, and clicking the box checks or clears every item.
 * m_bSettingCheckmarks stops the two controls' change events from triggering each other.
 */
using System;
using System.Windows.Forms;


namespace ZALDETIA.AdministrativeUI
{
    /// <summary>
    /// used to show a collection of items with a checkbox parallel to the list to offer a select all/None/Combination function
    /// </summary>
    public partial class ctlCheckedListBox : UserControl
    {
        #region private member variables
        /// <summary>
        /// True while code is changing check states, so ItemCheck and CheckedChanged ignore the
        /// changes that code causes.
        /// </summary>
        private bool m_bSettingCheckmarks;
        #endregion

        #region constructors
        public ctlCheckedListBox()
        {
            InitializeComponent();
        }
        #endregion

        #region public properties and methods
        public int AddItem(Object item)
        {
            int index = chklstList.Items.Add(item);
            // The adjustment is 0 because the item is already in the list when the count is taken.
            RefreshCheckAll(0);

            return index;
        }
        
        public int AddItem(Object item, bool isChecked)
        {
            int index = chklstList.Items.Add(item, isChecked);
            RefreshCheckAll(0);

            return index;
        }
        
        public int AddItem(Object item, CheckState check)
        {
            int index = chklstList.Items.Add(item, check);
            RefreshCheckAll(0);

            return index;
        }

        public void InsertItem(int index, object item)
        {
            chklstList.Items.Insert(index, item);
            RefreshCheckAll(0);
        }

        public void AddRange(object[] items)
        {
            chklstList.Items.AddRange(items);
            RefreshCheckAll(0);
        }
        
        public void AddRange(ListBox.ObjectCollection items)
        {
            chklstList.Items.AddRange(items);
            RefreshCheckAll(0);
        }
        
        public void RemoveItem(object item)
        {
            chklstList.Items.Remove(item);
            RefreshCheckAll(0);
        }
        
        public void RemoveItemAt(int index)
        {
            chklstList.Items.RemoveAt(index);
            RefreshCheckAll(0);
        }

        public void ClearItems()
        {
            chklstList.Items.Clear();
            RefreshCheckAll(0);
        }
        
        public CheckedListBox CheckedListBox
        {
            get { return chklstList; } 
        }
        
        public CheckBox CheckBox
        {
            get { return chkAll; }
        }
        
        public void SetColumnWidth(int width)
        {
            chklstList.ColumnWidth = width;
        }
        #endregion

        #region private methods
        private void chklstList_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (!m_bSettingCheckmarks)
            {
                int adjustment = 0;
                // ItemCheck fires before the new state is stored, so CheckedIndices still holds
                // the old count; the adjustment adds the pending change. Example: with 3 items and
                // 2 checked, the user checks the third, giving 2 + 1 = 3, which equals
                // Items.Count, so the box shows Checked.
                if (e.CurrentValue != CheckState.Checked && e.NewValue == CheckState.Checked)
                {
                    adjustment = ++adjustment;
                }
                else if (e.CurrentValue != CheckState.Unchecked && e.NewValue == CheckState.Unchecked)
                {
                    adjustment = --adjustment;
                }
                RefreshCheckAll(adjustment);
            }
        }

        private void RefreshCheckAll(int Adjustment)
        {
            // Saves and restores the flag so that a call made while the flag is already set does
            // not clear it early.
            bool bReset = m_bSettingCheckmarks;
            m_bSettingCheckmarks = true;
            int checkCount = chklstList.CheckedIndices.Count + Adjustment;
            CheckState ckstateAll;
            // An empty list gives a count of 0 and 0 items; the first test wins, so the box shows
            // Unchecked.
            if (checkCount == 0)
                ckstateAll = CheckState.Unchecked;
            else if (checkCount == chklstList.Items.Count)
                ckstateAll = CheckState.Checked;
            else
                ckstateAll = CheckState.Indeterminate;

            // Setting CheckState can raise CheckedChanged; the flag set above stops that handler
            // from rewriting all items.
            chkAll.CheckState = ckstateAll;
            m_bSettingCheckmarks = bReset;
        }
        #endregion
        #region ui events

        private void chkAll_CheckedChanged(object sender, EventArgs e)
        {
            // Ignores changes made by RefreshCheckAll, and ignores Indeterminate, which has no
            // single value to apply to the items.
            if (!m_bSettingCheckmarks && chkAll.CheckState != CheckState.Indeterminate)
            {
                m_bSettingCheckmarks = true;

                for (int item = 0; item < chklstList.Items.Count; item++)
                {
                    // Each SetItemChecked raises ItemCheck, which the flag suppresses; the box
                    // already shows the state being applied.
                    chklstList.SetItemChecked(item, chkAll.CheckState == CheckState.Checked);
                }

                m_bSettingCheckmarks = false;
            }
        }
        #endregion
    }
}
