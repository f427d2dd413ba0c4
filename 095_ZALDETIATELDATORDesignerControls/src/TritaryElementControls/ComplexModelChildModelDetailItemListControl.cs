using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;


using ZALDETIA.TELDATORCore.Elements.Model;
using ZALDETIA.TELDATORCore;
namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    /// <summary>
    /// Shows one docked row per entry in SourceItems. Rows are kept in pnlControls, most recently
    /// added first, while they appear on screen in list order.
    /// </summary>
    public class ComplexModelChildModelDetailItemListControl : UserControl
    {
        /// <summary>
        /// Create a new ComplexModelChildModelDetailItemListControl
        /// </summary>
        public ComplexModelChildModelDetailItemListControl()
        {
            InitializeComponent();

            // Rows are created only from list notifications, so every item must reach SourceItems
            // through this list to get a row.
            oSourceItems.ListChanged += new ListChangedEventHandler(oSourcePoints_ListChanged);
        }

        private BindingList<ComplexModelChildModelDetail> oSourceItems = new BindingList<ComplexModelChildModelDetail>();
        /// <summary>
        /// Gets the collection of child that are the source for the items displayed by this control
        /// </summary>
        public BindingList<ComplexModelChildModelDetail> SourceItems
        {
            get { return oSourceItems; }
        }

        /// <summary>
        /// Changing this value never alters the current selection. Going to single-select with
        /// several rows selected keeps them selected until the next change.
        /// </summary>
        private bool bAllowMultiSelect = false;
        /// <summary>
        /// Gets or sets a value that indicates whether multiple items can be selected, or only one
        /// </summary>
        public bool AllowMultiSelect
        {
            get { return this.bAllowMultiSelect; }
            set
            {
                if (bAllowMultiSelect != value)
                {
                    bAllowMultiSelect = value;

                    OnAllowMultiSelectChanged();
                }
            }
        }

        private bool bSelectionChanging = false;
        /// <summary>
        /// Gets a value that indicates whether the selection state of an item is changing
        /// </summary>
        public bool SelectionChanging
        {
            get { return this.bSelectionChanging; }
        }

        private bool bShowVisibleOption = true;
        /// <summary>
        /// Gets or sets a value that indicated whether or not to display the visible option for each detail item control
        /// </summary>
        [DefaultValue(true)]
        public bool ShowVisibleOption
        {
            get { return this.bShowVisibleOption; }
            set
            {
                if (bShowVisibleOption != value)
                {
                    bShowVisibleOption = value;

                    OnShowVisibleOptionChanged();
                }
            }
        }

        /// <summary>
        /// Gets the model details that are currently selected 
        /// </summary>
        /// <returns>An array of child models that are selected</returns>
        public ComplexModelChildModelDetail[] GetSelectedItems()
        {
            List<ComplexModelChildModelDetail> lstItems = new List<ComplexModelChildModelDetail>();

            // The cast assumes pnlControls holds only item rows. The result is newest-first, not
            // in SourceItems order.
            foreach(ComplexModelChildModelDetailItemControl oChild in pnlControls.Controls)
            {
                if (oChild.Selected)
                    lstItems.Add(oChild.SourceModelDetail);
            }

            return lstItems.ToArray();
        }
        /// <summary>
        /// Clear the selection state of each model detail in the list
        /// </summary>
        public void ClearSelection()
        {
            foreach (ComplexModelChildModelDetailItemControl oChild in pnlControls.Controls)
            {
                oChild.Selected = false;
            }
        }

        /// <summary>
        /// Change the selected state of a model detail
        /// </summary>
        /// <param name="SourceDetail">The model detail to set</param>
        /// <param name="Selected">The value to set on the model detail</param>
        public void SetSelection(ComplexModelChildModelDetail SourceDetail, bool Selected)
        {
            foreach (ComplexModelChildModelDetailItemControl oChild in pnlControls.Controls)
            {
                // Rows are matched by ChildID, not by reference, so every row sharing that ID is
                // changed. A null SourceDetail throws.
                if (oChild.SourceModelDetail.ChildID == SourceDetail.ChildID)
                    oChild.Selected = Selected;
            }
        }
        /// <summary>
        /// Change the enabled state of each model detail
        /// </summary>
        /// <param name="Enabled">The value to set on each model detail</param>
        public void SetEnabledAll(bool Enabled)
        {
            foreach (ComplexModelChildModelDetailItemControl oChild in pnlControls.Controls)
            {
                oChild.Enabled = Enabled;
            }
        }
        /// <summary>
        /// Change the enabled state for a given model detail
        /// </summary>
        /// <param name="SourceDetail">The model detail to change</param>
        /// <param name="Enabled">The value to set on the model detail</param>
        public void SetEnabled(ComplexModelChildModelDetail SourceDetail, bool Enabled)
        {
            foreach (ComplexModelChildModelDetailItemControl oChild in pnlControls.Controls)
            {
                // Same ChildID match as SetSelection.
                if (oChild.SourceModelDetail.ChildID == SourceDetail.ChildID)
                    oChild.Enabled = Enabled;
            }
        }

        /// <summary>
        /// Gets the collection of model details that have the visible state of false
        /// </summary>
        public ComplexModelChildModelDetail[] GetHiddenModelDetails()
        {
            List<ComplexModelChildModelDetail> oReturn = new List<ComplexModelChildModelDetail>();

            // Reads SourceItems rather than the rows, so the result is in list order.
            foreach (ComplexModelChildModelDetail oDetail in this.SourceItems)
            {
                if (!oDetail.Visible)
                    oReturn.Add(oDetail);
            }

            return oReturn.ToArray();
        }

        /// <summary>
        /// Event that fires when the AllowMultiSelect prpoerty changes
        /// </summary>
        public event EventHandler AllowMultiSelectChanged;
        /// <summary>
        /// Method that raises the AllowMultiSelectChanged event
        /// </summary>
        protected virtual void OnAllowMultiSelectChanged()
        {
            if (AllowMultiSelectChanged != null)
                AllowMultiSelectChanged(this, new EventArgs());
        }

        /// <summary>
        /// Event that fires when the selection state of a child changes
        /// </summary>
        public event EventHandler SelectionChanged;
        /// <summary>
        /// Method that raises the SelectionChanged event
        /// </summary>
        protected virtual void OnSelectionChanged()
        {
            if (SelectionChanged != null)
                SelectionChanged(this, new EventArgs());
        }

        /// <summary>
        /// Event that fires when the detail visible state of a child changes
        /// </summary>
        public event EventHandler DetailVisibleStateChanged;
        /// <summary>
        /// Method that raises the DetailVisibleStateChanged event
        /// </summary>
        protected virtual void OnDetailVisibleStateChanged()
        {
            if (DetailVisibleStateChanged != null)
                DetailVisibleStateChanged(this, new EventArgs());
        }

        /// <summary>
        /// Method called when the ShowVisibleOption property changes
        /// </summary>
        protected virtual void OnShowVisibleOptionChanged()
        {
            foreach (ComplexModelChildModelDetailItemControl oChild in pnlControls.Controls)
            {
                oChild.ShowVisibleOption = this.ShowVisibleOption;
            }
        }

        private void oSourcePoints_ListChanged(object sender, ListChangedEventArgs e)
        {
            switch (e.ListChangedType)
            {
                // Additions, deletions, replacements and resets change the rows. Other list
                // notifications leave the existing rows as they are.
                case ListChangedType.ItemAdded:
                    ComplexModelChildModelDetailItemControl oChild = new ComplexModelChildModelDetailItemControl();

                    oChild.Dock = DockStyle.Top;
                    oChild.BorderStyle = BorderStyle.FixedSingle;
                    // NewIndex is the position of the added item, so the row is bound to that same
                    // object.
                    oChild.SourceModelDetail = oSourceItems[e.NewIndex];
                    // New rows take the current setting; OnShowVisibleOptionChanged updates the
                    // rows that already exist.
                    oChild.ShowVisibleOption = this.ShowVisibleOption;

                    oChild.SelectedStateChanged += new EventHandler(oNewControl_SelectedStateChanged);
                    oChild.DetailVisibleStateChanged += new EventHandler(oNewControl_DetailVisibleStateChanged);

                    pnlControls.Controls.Add(oChild);
                    // The row just added is last in the collection. WinForms docks controls from
                    // the end of the collection backwards, so moving the new row to index 0 docks
                    // it last and places it below the earlier Top rows. As a result, foreach over
                    // pnlControls visits the newest row first.
                    pnlControls.Controls.SetChildIndex(pnlControls.Controls[pnlControls.Controls.Count - 1],0);
                    break;
                case ListChangedType.ItemDeleted:
                    // Rows are newest-first, so list index i maps to row Count - 1 - i.
                    int iDeletedRow = pnlControls.Controls.Count - 1 - e.NewIndex;
                    if (iDeletedRow >= 0 && iDeletedRow < pnlControls.Controls.Count)
                    {
                        ComplexModelChildModelDetailItemControl oRemoved =
                            (ComplexModelChildModelDetailItemControl)pnlControls.Controls[iDeletedRow];
                        bool bWasSelected = oRemoved.Selected;

                        oRemoved.SelectedStateChanged -= new EventHandler(oNewControl_SelectedStateChanged);
                        oRemoved.DetailVisibleStateChanged -= new EventHandler(oNewControl_DetailVisibleStateChanged);
                        pnlControls.Controls.Remove(oRemoved);
                        oRemoved.Dispose();

                        if (bWasSelected)
                            OnSelectionChanged();
                    }
                    break;
                case ListChangedType.ItemChanged:
                    // A null PropertyDescriptor means the entry itself was replaced.
                    int iChangedRow = pnlControls.Controls.Count - 1 - e.NewIndex;
                    if (e.PropertyDescriptor == null && iChangedRow >= 0 && iChangedRow < pnlControls.Controls.Count)
                        ((ComplexModelChildModelDetailItemControl)pnlControls.Controls[iChangedRow]).SourceModelDetail =
                            oSourceItems[e.NewIndex];
                    break;
                case ListChangedType.Reset:
                    // Every row is dropped here, and rows only return through later ItemAdded
                    // notifications.
                    pnlControls.Controls.Clear();
                    break;
            }
        }

        private void oNewControl_DetailVisibleStateChanged(object sender, EventArgs e)
        {
            OnDetailVisibleStateChanged();
        }
        private void oNewControl_SelectedStateChanged(object sender, EventArgs e)
        {
            // Clearing and reselecting below can raise SelectedStateChanged from other rows. While
            // the flag is set those nested calls do nothing, so SelectionChanged fires once per
            // outer change.
            if (!SelectionChanging)
            {
                bSelectionChanging = true;

                // In single-select mode, a row that turns on clears all the others. A row that
                // turns off leaves nothing selected.
                if (!AllowMultiSelect)
                {
                    // Read before ClearSelection, because clearing also resets the sender.
                    bool bSelected = ((ComplexModelChildModelDetailItemControl)sender).Selected;

                    this.ClearSelection();

                    if(bSelected)
                        ((ComplexModelChildModelDetailItemControl)sender).Selected = true;
                }

                // The flag is reset before raising, so SelectionChanged handlers see
                // SelectionChanging as false.
                bSelectionChanging = false;

                OnSelectionChanged();
            }
        }

        private IContainer components = null;
        private Panel pnlControls;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.pnlControls = new Panel();
            this.SuspendLayout();
            // 
            // pnlControls
            // 
            this.pnlControls.AutoScroll = true;
            this.pnlControls.Dock = DockStyle.Fill;
            this.pnlControls.Location = new Point(0, 0);
            this.pnlControls.Name = "pnlControls";
            this.pnlControls.Size = new Size(243, 307);
            this.pnlControls.TabIndex = 0;
            // 
            // ComplexModelChildModelDetailItemListControl
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.pnlControls);
            this.Name = "ComplexModelChildModelDetailItemListControl";
            this.Size = new Size(243, 307);
            this.ResumeLayout(false);
        }
    }
}
