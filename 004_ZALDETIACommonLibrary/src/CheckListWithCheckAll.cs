using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Checked list box with a "check all" box that shows Checked, Unchecked or Indeterminate, and
    /// keeps its column width fitted to the widest item.
    /// </summary>
    public class CheckListWithCheckAll : UserControl
    {
        #region Private Member Variables

        /// <summary>
        /// True while this class changes check states itself. The two handlers use it to ignore the
        /// events their own changes raise.
        /// </summary>
        private bool m_SettingCheckmarks;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.CheckBox chkAll;
        private System.Windows.Forms.CheckedListBox chklstList;

        #endregion

        #region Delegates

        public delegate void CheckListBoxItemCheckDelegate(object sender, ItemCheckEventArgs e);

        #endregion

        #region Events

        public event CheckListBoxItemCheckDelegate CheckListBox_ItemCheck;

        #endregion

        #region Control Event Handlers

        /// <summary>
        /// Only a user change to Checked or Unchecked is pushed to every item. Indeterminate is
        /// only a display state.
        /// </summary>
        private void chkAll_CheckedChanged(object sender, EventArgs e)
        {
            // If the CheckedChanged event was raised by a change in the checkmarks 
            // by this class then throw the event out.  If it is from a user action 
            // then we have to redo the checkboxes to agree with the state

            if (!m_SettingCheckmarks && (chkAll.CheckState != CheckState.Indeterminate))
            {
                //  We do not want the Check List Box code to execute when we 
                //  technically have not added or removed an item from it

                m_SettingCheckmarks = true;

                //  Check or uncheck all the boxes in the check list box
                //  depending on the state of the Check ALL

                for (int i = 0; i < chklstList.Items.Count; i++)
                    chklstList.SetItemChecked(i, chkAll.CheckState == CheckState.Checked);

                //  Turn this event handler back on

                m_SettingCheckmarks = false;
            }
        }

        /// <summary>
        /// Subscribers are notified even while check all is setting items. This runs before the
        /// item's state changes, so CheckedIndices does not yet include it.
        /// </summary>
        private void chklstList_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            //  All we need to use this event for is for the Check All checkbox 
            //  to determine if it is checked, unchecked, or if it is now an 
            //  intermediate value -- that there are some items checked, but not all of them

            RaiseCheckListBox_ItemCheckEvent(sender, e);

            if (!m_SettingCheckmarks)
            {
                // With 5 items and 4 checked, checking the fifth gives 4 + 1 = 5, which equals
                // Items.Count, so check all becomes Checked.
                int iAdjustment = 0;

                //  If the item is checked, adjust the counter up by one
                if ((e.CurrentValue != CheckState.Checked) && (e.NewValue == CheckState.Checked))
                    iAdjustment++;

                //  If the item is unchecked, adjust the counter down by one
                else if ((e.CurrentValue != CheckState.Unchecked) && (e.NewValue == CheckState.Unchecked))
                    iAdjustment--;


                RefreshCheckAll(iAdjustment);
            }
        }

        #endregion

        #region Constructors/Destructors

        public CheckListWithCheckAll()
            : base()
        {
            InitializeComponent();
        }

        #endregion

        #region Public Properties

        public CheckedListBox CheckedListBox
        {
            get
            {
                return chklstList;
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Every method that changes the items passes 0, so the check all state and the column
        /// width are both recomputed.
        /// </summary>
        public int AddItem(object item)
        {
            int iNewIndex = chklstList.Items.Add(item);
            RefreshCheckAll(0);
            return iNewIndex;
        }
        public int AddItem(object item, bool isChecked)
        {
            int iNewIndex = chklstList.Items.Add(item, isChecked);
            RefreshCheckAll(0);
            return iNewIndex;
        }
        public int AddItem(object item, CheckState check)
        {
            int iNewIndex = chklstList.Items.Add(item, check);
            RefreshCheckAll(0);
            return iNewIndex;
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

        /// <summary>
        /// Setting Checked raises CheckedChanged, which checks or unchecks every item.
        /// </summary>
        public void SetCheckAllState(bool checkState)
        {
            chkAll.Checked = checkState;
        }

        public void SetCheckAllEnabled(bool enabled)
        {
            chkAll.Enabled = enabled;
        }


        #endregion

        #region Private Methods

        private void RaiseCheckListBox_ItemCheckEvent(object sender, ItemCheckEventArgs e)
        {
            if (CheckListBox_ItemCheck != null)
                CheckListBox_ItemCheck(sender, e);
        }

        private void RefreshCheckAll(int Adjustment)
        {
            //  Store off the existing CheckmarkAltered flag and reset it at the 
            //  end of the function

            bool CheckmarkAlteredTemp = m_SettingCheckmarks;

            // Assigning chkAll.CheckState raises CheckedChanged. Without the flag, that would push
            // the new state back onto every item. The caller's value is restored afterwards.
            m_SettingCheckmarks = true;
            int NumberChecked = chklstList.CheckedIndices.Count + Adjustment;

            // Tested before the full-count case, so an empty list shows Unchecked rather than
            // Checked.
            if (NumberChecked == 0)
                chkAll.CheckState = CheckState.Unchecked;

            else if (NumberChecked == chklstList.Items.Count)
                chkAll.CheckState = CheckState.Checked;

            else
                chkAll.CheckState = CheckState.Indeterminate;

            m_SettingCheckmarks = CheckmarkAlteredTemp;


            // Resize the width of the columns.
            // Resizing the columns is expensive so don't do it when we are just
            // selecting checkboxes for the user, only when the Adjustment is 0
            // because the user has deleted or added a line.
            if (Adjustment == 0)
            {
                // An ItemCheck that leaves the checked count unchanged also passes 0, so that path
                // measures too.
                int MagicNumWidth = 20;
                int MaxStringWidth = 0;
                using (Graphics g = CreateGraphics())
                {
                    for (int i = 0; i < chklstList.Items.Count; i++)
                        MaxStringWidth = Math.Max((int)g.MeasureString(chklstList.Items[i].ToString(), chklstList.Font).Width, MaxStringWidth);
                }
                // With the widest item measuring 130 pixels, ColumnWidth becomes 150.
                chklstList.ColumnWidth = MaxStringWidth + MagicNumWidth;
            }
        }
        #endregion

        #region IDispose

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        #endregion

        #region Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CheckListWithCheckAll));
            this.chkAll = new System.Windows.Forms.CheckBox();
            this.chklstList = new System.Windows.Forms.CheckedListBox();
            this.SuspendLayout();
            // 
            // chkAll
            // 
            resources.ApplyResources(this.chkAll, "chkAll");
            this.chkAll.Name = "chkAll";
            this.chkAll.CheckedChanged += new System.EventHandler(this.chkAll_CheckedChanged);
            // 
            // chklstList
            // 
            this.chklstList.CheckOnClick = true;
            resources.ApplyResources(this.chklstList, "chklstList");
            this.chklstList.MultiColumn = true;
            this.chklstList.Name = "chklstList";
            this.chklstList.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.chklstList_ItemCheck);
            // 
            // CheckListWithCheckAll
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.chklstList);
            this.Controls.Add(this.chkAll);
            this.Name = "CheckListWithCheckAll";
            this.ResumeLayout(false);

        }

        #endregion
    }
}
