/*
 * Pairs a list of drawing offset groups with an editor for the selected one. The list box is bound
 * to the DataContext, and CurrentOffsetGroup feeds the embedded DrawingOffsetGroupControl. Add,
 * save, remove and cancel do not store anything here: they raise events for the host, and then
 * OnListReloadRequested re-reads the list box selection into CurrentOffsetGroup. Before the
 * selection moves, RunCurrentOffsetGroupChangedValidation asks whether to save a new or edited
 * group, so the prompt is about the group being left.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRia;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public partial class DrawingOffsetGroupListingControl : GC_DrawingOffsetGroupListingControl
    {
        /// <summary>
        /// Each of these is raised with an empty EventArgs. Save and remove are always followed by
        /// a list reload.
        /// </summary>
        public event EventHandler SaveGroupRequested;
        public event EventHandler RemoveGroupRequested;
        public event EventHandler ListReloadRequested;
        public event EventHandler ReadOnlyStateChanged;

        /// <summary>
        /// True from the moment Add is pressed until the new group is saved, cancelled or discarded
        /// at a selection change.
        /// </summary>
        bool bAddingGroup;
        /// <summary>
        /// Copied into the type selection dialog each time adding starts, so later changes by the
        /// host show up on the next Add.
        /// </summary>
        BindingList<DrawingOffsetGroupType> oAvailableDrawingOffsetGroupTypes = new BindingList<DrawingOffsetGroupType>();
        DrawingOffsetGroup oCurrentOffsetGroup;
        bool bReadOnly;

        public DrawingOffsetGroupListingControl()
        {
            InitializeComponent();

            // Items are shown by their Name property, with ID as the value member.
            this.lbxDrawingOffsetGroups.DisplayMember = "Name";
            this.lbxDrawingOffsetGroups.ValueMember = "ID";
        }

        #region Property and Collection Overrides

        protected override void OnDataContextChanged()
        {
            // A null DataContext leaves the previous data source in the list box.
            if (this.DataContext != null)
                this.lbxDrawingOffsetGroups.DataSource = this.DataContext;

            base.OnDataContextChanged();
        }

        /// <summary>
        /// This and the next three lists are forwarded from the embedded editor, so filling them
        /// here fills the editor's choices.
        /// </summary>
        public BindingList<KeyValuePair<string, int>> AvailableSeries
        {
            get { return this.ctlDrawingOffsetGroup.AvailableSeries; }
        }

        public BindingList<KeyValuePair<string, ProductTypes>> AvailableProductTypes
        {
            get { return this.ctlDrawingOffsetGroup.AvailableProductTypes; }
        }

        public BindingList<KeyValuePair<string, WindowTypes>> AvailableShapes
        {
            get { return this.ctlDrawingOffsetGroup.AvailableShapes; }
        }

        public BindingList<KeyValuePair<string, ProductTypes>> AvailableBaseProductTypes
        {
            get { return this.ctlDrawingOffsetGroup.AvailableBaseProductTypes; }
        }

        public BindingList<KeyValuePair<string, ProductConfigurations>> AvailableProductConfigurations
        {
            get { return this.ctlDrawingOffsetGroup.AvailableProductConfigurations; }
        }

        public BindingList<DrawingOffsetGroupType> AvailableDrawingOffsetGroupTypes
        {
            get { return this.oAvailableDrawingOffsetGroupTypes; }
        }

        public bool AddingGroup
        {
            get { return this.bAddingGroup; }
            set
            {
                // The guard keeps a repeated assignment of true from reopening the type dialog.
                if (this.bAddingGroup != value)
                {
                    this.bAddingGroup = value;
                    this.OnAddingGroupChanged();
                }
            }
        }

        public DrawingOffsetGroup CurrentOffsetGroup
        {
            get { return this.oCurrentOffsetGroup; }
            protected set
            {
                // Only a real change rebinds the editor, which is why the reload clears this
                // property first.
                if (this.oCurrentOffsetGroup != value)
                {
                    this.oCurrentOffsetGroup = value;
                    this.OnCurrentOffsetGroupChanged();
                }
            }
        }

        [DefaultValue(false)]
        public bool ReadOnly
        {
            get { return this.bReadOnly; }
            set
            {
                if (this.bReadOnly != value)
                {
                    this.bReadOnly = value;
                    this.OnReadOnlyStateChanged();
                }
            }
        }
        #endregion

        #region Methods

        public void RunCurrentOffsetGroupChangedValidation()
        {
            // A new, unsaved group is checked first. Answering Yes raises a save, which also
            // reloads; No reloads and drops the new group. Either way the adding state ends.
            if (this.AddingGroup == true)
            {
                if (MessageBox.Show("Do you want to save the new offset group?", "Save Prompt", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    this.OnSaveGroup();
                }
                else
                {
                    this.OnListReloadRequested();
                }

                this.AddingGroup = false;
            }
            else if (this.ctlDrawingOffsetGroup.IsDataContextChanged() == true)
            {
                if (MessageBox.Show("A change was made to the current offset group.  Do you want to save those changes?", "Save Prompt", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    this.OnSaveGroup();
                }
                else
                {
                    this.OnListReloadRequested();
                }
            }
        }

        #region Event Handlers

        /// <summary>
        /// Method invoked when the AddingGroup property is set.
        /// </summary>
        protected virtual void OnAddingGroupChanged()
        {
            if (this.AddingGroup == true)
            {
                // The dialog receives every available group type. The chosen type seeds a fresh
                // group through GenerateNewOffsetGroup.
                SelectDrawingGroupTypeForm oForm = new SelectDrawingGroupTypeForm();

                foreach (DrawingOffsetGroupType oDrawingOffsetGroupType in this.AvailableDrawingOffsetGroupTypes)
                {
                    oForm.AvailableOffsetGroupTypes.Add(oDrawingOffsetGroupType);
                }

                if (oForm.ShowDialog(this) == DialogResult.OK)
                {
                    // The new group is shown in the editor but is not in the list box until the
                    // host saves it and the list is reloaded.
                    this.CurrentOffsetGroup = DrawingOffsetGroup.GenerateNewOffsetGroup(oForm.SelectedOffsetGroupType);
                }
                else
                {
                    // A cancelled dialog clears the flag. The nested change handler does nothing
                    // when the flag is false.
                    this.AddingGroup = false;
                }

                this.btnSave.Enabled = true;
            }
        }

        /// <summary>
        /// Method called when the save button is clicked.
        /// </summary>
        protected virtual void OnSaveGroup()
        {
            if (this.SaveGroupRequested != null)
                this.SaveGroupRequested(this, new EventArgs());

            this.OnListReloadRequested();
        }

        /// <summary>
        /// Method called when the remove button is clicked.
        /// </summary>
        protected virtual void OnRemoveGroup()
        {
            if (this.RemoveGroupRequested != null)
                this.RemoveGroupRequested(this, new EventArgs());

            this.OnListReloadRequested();
        }

        /// <summary>
        /// Method called when a reload of the list is being requested.
        /// </summary>
        protected virtual void OnListReloadRequested()
        {
            if (this.ListReloadRequested != null)
                this.ListReloadRequested(this, new EventArgs());

            // Nulling first forces a change even when the selected item is the same object as
            // before, so the editor always rebinds after a reload.
            this.CurrentOffsetGroup = null;
            this.CurrentOffsetGroup = (DrawingOffsetGroup)lbxDrawingOffsetGroups.SelectedItem;
            // With nothing selected, Remove and Save are disabled.
            btnRemove.Enabled = (this.CurrentOffsetGroup != null);
            btnSave.Enabled = (this.CurrentOffsetGroup != null);
        }

        /// <summary>
        /// Method called when the CurrentOffsetGroup property's value has changed.
        /// </summary>
        protected virtual void OnCurrentOffsetGroupChanged()
        {
            this.ctlDrawingOffsetGroup.DataContext = this.CurrentOffsetGroup;
        }

        /// <summary>
        /// Method called when the value of the ReadOnly property has changed.
        /// </summary>
        protected virtual void OnReadOnlyStateChanged()
        {
            // Read-only mode hides both button panels but leaves the list and the editor visible.
            this.pnlAddRemove.Visible = !this.ReadOnly;
            this.pnlSaveCancel.Visible = !this.ReadOnly;

            if (this.ReadOnlyStateChanged != null)
                this.ReadOnlyStateChanged(this, new EventArgs());
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            this.AddingGroup = true;
        }

        private void btnRemove_Click(object sender, EventArgs e)
        {
            this.OnRemoveGroup();
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            // OnSaveGroup reloads before the flag is cleared. Clearing it afterwards then has no
            // further effect.
            this.OnSaveGroup();
            this.AddingGroup = false;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Cancel discards edits by reloading the selected item from the list.
            this.OnListReloadRequested();
            this.AddingGroup = false;
        }

        private void DrawingOffsetGroupListingControl_Load(object sender, EventArgs e)
        {
            // The first reload on load lets the host fill the list and puts the initial selection
            // into the editor.
            this.OnListReloadRequested();
        }

        private void lbxDrawingOffsetGroups_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Validation runs before CurrentOffsetGroup is switched, so it still inspects the
            // group that is being left.
            this.RunCurrentOffsetGroupChangedValidation();

            this.CurrentOffsetGroup = (DrawingOffsetGroup)lbxDrawingOffsetGroups.SelectedItem;
        }
        #endregion
        #endregion
    }
}
