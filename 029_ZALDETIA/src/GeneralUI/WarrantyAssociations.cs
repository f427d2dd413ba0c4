/*
 * Windows Forms control that lets the user choose which warranties are associated, starting from a
 * list of current warranty IDs and a list of available warranties. Initialize must be called
 * first. It fills a checked list box in which for-all-clients warranties are indeterminate and
 * locked, and an all box that checks every item and disables the list. AssociatedWarranties reads
 * the result back; when no warranties are available, it returns the current IDs unchanged.
 */
namespace ZALDETIA.GeneralUI
{
    using System;
    using System.Collections.Generic;
    using System.Windows.Forms;
    using ZALDETIA.ApplicationObject;
    using ZALDETIA.CommonLibrary;

    public partial class WarrantyAssociations : UserControl
    {
        private clsApplicationObject m_oAppObject;
        private WarrantyList m_lAvailableWarranties;
        private List<Int32> m_lCurrentWarranties;
        private List<Int32> m_lAssociatedWarranties;
        /// <summary>
        /// Set just before chkAll is checked from code, so its handler skips rebuilding the list.
        /// </summary>
        private bool m_bCheckAllFromCode;
        /// <summary>
        /// True while InitializeControls fills the list, so the ItemCheck handler lets states be
        /// set freely.
        /// </summary>
        private bool m_bLoading;

        public WarrantyAssociations()
        {
            InitializeComponent();
            m_lAssociatedWarranties = new List<Int32>();
            m_lCurrentWarranties = new List<Int32>();
            m_lAvailableWarranties = new WarrantyList();
        }

        public void Initialize(clsApplicationObject AppObject, List<Int32> CurrentWarranties, WarrantyList AvailableWarranties)
        {
            m_oAppObject = AppObject;
            // Null arguments are replaced by empty lists, so later reads never see null.
            m_lCurrentWarranties = CurrentWarranties ?? new List<Int32>();
            m_lAvailableWarranties = AvailableWarranties ?? new WarrantyList();
            if (m_lAvailableWarranties.Count == 0)
            {
                // With nothing to show, the current IDs pass straight through as the associated
                // ones and no list is built.
                m_lAssociatedWarranties.AddRange(m_lCurrentWarranties);
            }
            else
            {
                InitializeControls();
            }
        }

        /// <summary>
        /// Rebuilt from the list on every read when warranties are available. CheckedItems also
        /// holds Indeterminate (for-all-clients) items, so their IDs are returned too.
        /// </summary>
        public List<Int32> AssociatedWarranties
        {
            get
            {
                if (m_lAvailableWarranties.Count == 0)
                {
                    return m_lAssociatedWarranties;
                }
                m_lAssociatedWarranties.Clear();
                foreach (Warranty oWarranty in chklstWarranties.CheckedItems)
                {
                    m_lAssociatedWarranties.Add(oWarranty.ID);
                }
                return m_lAssociatedWarranties;
            }
        }

        private void InitializeControls()
        {
            m_bLoading = true;
            chklstWarranties.BeginUpdate();
            chklstWarranties.Items.Clear();
            foreach (Warranty oWarranty in m_lAvailableWarranties)
            {
                // For-all-clients warranties are always indeterminate, even when chkAll is ticked.
                // Other warranties are checked if chkAll is ticked or their ID is among the
                // current ones.
                CheckState csValue = CheckState.Unchecked;
                if (oWarranty.ForAllClients)
                {
                    csValue = CheckState.Indeterminate;
                }
                else if (chkAll.Checked || m_lCurrentWarranties.Contains(oWarranty.ID))
                {
                    csValue = CheckState.Checked;
                }
                chklstWarranties.Items.Add(oWarranty, csValue);
            }
            chklstWarranties.EndUpdate();
            // CheckedItems counts indeterminate items too. For example, 3 items where 1 is for all
            // clients and 2 are current gives 3 of 3, so chkAll is ticked from code and the list
            // is disabled.
            if (chklstWarranties.CheckedItems.Count == chklstWarranties.Items.Count)
            {
                m_bCheckAllFromCode = true;
                chkAll.Checked = true;
            }
            m_bLoading = false;
        }

        private void chkAll_CheckedChanged(object sender, EventArgs e)
        {
            // Only a user tick rebuilds the list with every item checked. Unticking keeps the item
            // states as they were and just re-enables the list.
            if (!m_bCheckAllFromCode)
            {
                if (chkAll.Checked)
                {
                    InitializeControls();
                }
            }

            chklstWarranties.Enabled = !chkAll.Checked;
            // Cleared on every call, so only the change right after it was set is treated as
            // coming from code.
            m_bCheckAllFromCode = false;
        }

        private void chklstWarranties_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (!m_bLoading)
            {
                // After loading, the user cannot change an indeterminate item: the requested state
                // is replaced by its current one.
                if (e.CurrentValue == CheckState.Indeterminate)
                {
                    e.NewValue = CheckState.Indeterminate;
                }
            }
        }
    }
}
