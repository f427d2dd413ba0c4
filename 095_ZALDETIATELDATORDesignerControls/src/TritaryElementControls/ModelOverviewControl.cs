/*
 * Manages simple and complex models on two tabs. Each tab has a read-only grid of ModelOverview
 * rows, bound to a BindingList, next to a detail editor control. The host application supplies and
 * stores the data by handling the refresh, details, saved and removed events. The control itself
 * only tracks the adding and editing flags, switches which parts of the UI are enabled, and raises
 * those events. Add, Edit and Copy turn editing on, which locks the grid and unlocks Save/Cancel.
 * Save validates, raises Saved, refreshes with the previous selection restored by ID, and turns
 * editing off. Initialize must be called to pass script generation parameters to both editors.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.Model;
using ZALDETIA.TELDATORCore.Elements.Scene;
using System.ComponentModel;
using ZALDETIA.TELDATORCore;
using System.Data.SqlClient;
using WeltaRia;

namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    /// <summary>
    /// Provides methods that allow the user to add/remove/edit simple and complex models.
    /// </summary>
    public class ModelOverviewControl : UserControl
    {
        #region EventHandlers / Events

        /// <summary>
        /// Event handler for the <see cref="SimpleModelsRefreshRequested"/> event.
        /// </summary>
        public event EventHandler SimpleModelsRefreshRequested;
        /// <summary>
        /// Event handler for the <see cref="SimpleModelAdded"/> event.
        /// </summary>
        public event EventHandler<ModelOverviewActionEventArgs> SimpleModelAdded;
        /// <summary>
        /// Event handler for the <see cref="SimpleModelRemoved"/> event.
        /// </summary>
        public event EventHandler<ModelOverviewActionEventArgs> SimpleModelRemoved;
        /// <summary>
        /// Event handler for the <see cref="SimpleModelEditing"/> event.
        /// </summary>
        public event EventHandler SimpleModelEditing;
        /// <summary>
        /// Event handler for the <see cref="SimpleModelEditingCompleted"/> event.
        /// </summary>
        public event EventHandler SimpleModelEditingCompleted;
        /// <summary>
        /// Event handler for the <see cref="SimpleModelSaved"/> event.
        /// </summary>
        public event EventHandler SimpleModelSaved;
        /// <summary>
        /// Event handler for the <see cref="SimpleModelDetailsRequested"/> event.
        /// </summary>
        public event EventHandler<ModelOverviewActionEventArgs> SimpleModelDetailsRequested;

        /// <summary>
        /// Event handler for the <see cref="ComplexModelsRefreshRequested"/> event.
        /// </summary>
        public event EventHandler ComplexModelsRefreshRequested;
        /// <summary>
        /// Event handler for the <see cref="ComplexModelAdded"/> event.
        /// </summary>
        public event EventHandler<ModelOverviewActionEventArgs> ComplexModelAdded;
        /// <summary>
        /// Event handler for the <see cref="ComplexModelRemoved"/> event.
        /// </summary>
        public event EventHandler<ModelOverviewActionEventArgs> ComplexModelRemoved;
        /// <summary>
        /// Event handler for the <see cref="ComplexModelEditing"/> event.
        /// </summary>
        public event EventHandler ComplexModelEditing;
        /// <summary>
        /// Event handler for the <see cref="ComplexModelEditingCompleted"/> event.
        /// </summary>
        public event EventHandler ComplexModelEditingCompleted;
        /// <summary>
        /// Event handler for the <see cref="ComplexModelSaved"/> event.
        /// </summary>
        public event EventHandler ComplexModelSaved;
        /// <summary>
        /// Event handler for the <see cref="ComplexModelDetailsRequested"/> event.
        /// </summary>
        public event EventHandler<ModelOverviewActionEventArgs> ComplexModelDetailsRequested;

        /// <summary>
        /// Event handler for the <see cref="AllowSimpleModelEditingStateChanged"/> event.
        /// </summary>
        public event EventHandler AllowSimpleModelEditingStateChanged;
        /// <summary>
        /// Event handler for the <see cref="AllowComplexModelEditingStateChanged"/> event.
        /// </summary>
        public event EventHandler AllowComplexModelEditingStateChanged;
        #endregion

        #region Fields
        /// <summary>
        /// Backing for property <see cref="SimpleModelsSource"/>
        /// </summary>
        private BindingList<ModelOverview> oSimpleModelsSource = new BindingList<ModelOverview>();
        /// <summary>
        /// Backing for property <see cref="ComplexModelsSource"/>
        /// </summary>
        private BindingList<ModelOverview> oComplexModelsSource = new BindingList<ModelOverview>();

        /// <summary>
        /// Backing for property <see cref="AllowSimpleModelEditing"/>
        /// </summary>
        private bool bAllowSimpleModelEditing = true;
        /// <summary>
        /// Backing for property <see cref="AllowComplexModelEditing"/>
        /// </summary>
        private bool bAllowComplexModelEditing = true;


        /// <summary>
        /// Backing for property <see cref="EditingSimpleModel"/>
        /// </summary>
        private bool bEditingSimpleModel = false;
        /// <summary>
        /// Backing for property <see cref="AddingSimpleModel"/>
        /// </summary>
        private bool bAddingSimpleModel = false;
        /// <summary>
        /// Backing for property <see cref="EditingComplexModel"/>
        /// </summary>
        private bool bEditingComplexModel = false;
        /// <summary>
        /// Backing for property <see cref="AddingComplexModel"/>
        /// </summary>
        private bool bAddingComplexModel = false;

        /// <summary>
        /// Holds the TabPage that is currently selected.
        /// </summary>
        private TabPage m_oCurrentlySelectedTab;

        #endregion

        /// <summary>
        /// Instantiates a new instance of the <see cref="ModelOverviewControl"/> class.
        /// </summary>
        public ModelOverviewControl()
        {
            // Creates every child control and wires their events; anything below that touches a
            // grid, editor or tab page relies on this running first.
            InitializeComponent();

            // Matches tcMain.SelectedIndex = 0 set by the designer code;
            // tcMain_SelectedIndexChanged compares against this field to tell a real tab change
            // from the reverting one it triggers itself.
            m_oCurrentlySelectedTab = this.tpSimpleModels;

            //DataSource can only be set after the column layout has already been set.
            this.dgvSimpleModels.AutoGenerateColumns = false;
            // With auto-generation off, each grid shows only its two designer columns, which bind
            // by DataPropertyName to the ID and Name of each ModelOverview.
            this.dgvComplexModels.AutoGenerateColumns = false;
            // The list instances bound here are never replaced, so a host refills the same lists
            // returned by the source properties, and a Remove on a list also drops its grid row.
            this.dgvSimpleModels.DataSource = this.SimpleModelsSource;
            this.dgvComplexModels.DataSource = this.ComplexModelsSource;
        }

        #region Initialization Method(s)
        /// <summary>
        /// Forwards the same parameters to both detail editors, complex first, with no check of its
        /// own on the argument.
        /// </summary>
        public void Initialize(ScriptGenerationParameters ScriptGenerationParameters)
        {
            this.ctlComplexModel.Initialize(ScriptGenerationParameters);
            this.ctlSimpleModel.Initialize(ScriptGenerationParameters);
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// Gets the overview source for simple models.
        /// </summary>
        public BindingList<ModelOverview> SimpleModelsSource
        {
            // There is no setter, so the grid binding made in the constructor stays valid for the
            // life of the control.
            get { return this.oSimpleModelsSource; }
        }
        /// <summary>
        /// Gets the overview source for complex models.
        /// </summary>
        public BindingList<ModelOverview> ComplexModelsSource
        {
            get { return this.oComplexModelsSource; }
        }
        /// <summary>
        /// Gets or sets a value indicating whether a user is permetted to add, edit or delete simple models.
        /// </summary>
        /// <remarks>
        /// Useful for implementing a lock/unlock mechanism within the host application to prevent concurrent edits.
        /// </remarks>
        [DefaultValue(true)]
        public Boolean AllowSimpleModelEditing
        {
            get { return this.bAllowSimpleModelEditing; }
            set
            {
                // Only a real change updates the Edit button and raises
                // AllowSimpleModelEditingStateChanged; assigning the current value again does
                // nothing.
                if (this.bAllowSimpleModelEditing != value)
                {
                    this.bAllowSimpleModelEditing = value;
                    this.OnAllowSimpleModelEditingStateChanged();
                }
            }
        }
        /// <summary>
        /// Gets or sets a value indicating whether a user is permetted to add, edit or delete complex models.
        /// </summary>
        /// <remarks>
        /// Useful for implementing a lock/unlock mechanism within the host application to prevent concurrent edits.
        /// </remarks>
        [DefaultValue(true)]
        public Boolean AllowComplexModelEditing
        {
            get { return this.bAllowComplexModelEditing; }
            set
            {
                // Same rule as the simple flag: only an actual change touches the complex Edit
                // button and raises its event.
                if (this.bAllowComplexModelEditing != value)
                {
                    this.bAllowComplexModelEditing = value;
                    this.OnAllowComplexModelEditingStateChanged();
                }
            }
        }
        /// <summary>
        /// Gets a value indicating whether the user is currently in the process of editing a simple model.
        /// </summary>
        public Boolean EditingSimpleModel
        {
            // Although documented as get-only, the setter is public; it is the single switch for
            // simple edit mode, because each change runs OnEditingSimpleModelChanged to flip the
            // editor, listing panel and action toolbar.
            get { return this.bEditingSimpleModel; }
            set
            {
                if (this.bEditingSimpleModel != value)
                {
                    this.bEditingSimpleModel = value;
                    this.OnEditingSimpleModelChanged();
                }
            }
        }
        /// <summary>
        /// Gets a value indicating whether the user is currently in the process of adding a new simple model.
        /// </summary>
        public Boolean AddingSimpleModel
        {
            get { return this.bAddingSimpleModel; }
            // Only this class or a subclass can set it, and OnAddingSimpleModelChanged does
            // nothing, so its effect is to stop LoadSimpleModelDetails from requesting details
            // while a new model is in the editor.
            protected set
            {
                if (this.bAddingSimpleModel != value)
                {
                    this.bAddingSimpleModel = value;
                    this.OnAddingSimpleModelChanged();
                }
            }
        }
        /// <summary>
        /// Gets a value indicating whether the user is currently in the process of editing a complex model.
        /// </summary>
        public Boolean EditingComplexModel
        {
            get { return this.bEditingComplexModel; }
            // Public setter like the simple counterpart; each change runs
            // OnEditingComplexModelChanged, which toggles the complex editor, listing panel and
            // Save/Cancel strip.
            set
            {
                if (this.bEditingComplexModel != value)
                {
                    this.bEditingComplexModel = value;
                    this.OnEditingComplexModelChanged();
                }
            }
        }
        /// <summary>
        /// Gets a value indicating whether the user is currently in the process of adding a new complex model.
        /// </summary>
        public Boolean AddingComplexModel
        {
            get { return this.bAddingComplexModel; }
            // Read by LoadComplexModelDetails to skip the details request while a new complex
            // model sits in the editor.
            protected set
            {
                if (this.bAddingComplexModel != value)
                {
                    this.bAddingComplexModel = value;
                    this.OnAddingComplexModelChanged();
                }
            }
        }

        public BindingList<Int32> LockedSimpleModelIDs
        {
            get
            {
                // Comes from the complex model editor, not the simple one, and hands back that
                // editor's own list rather than a snapshot.
                return this.ctlComplexModel.LockedSimpleModelIDs;
            }
        }
        /// <summary>
        /// Gets or sets the simple model instance that will be displayed in the simple model control.
        /// </summary>
        public SimpleModel SimpleModelDetails
        {
            get
            {
                return this.ctlSimpleModel.SourceModel;
            }
            set
            {
                // Replaces what the simple editor shows without touching the adding or editing
                // flags.
                this.ctlSimpleModel.SourceModel = value;
            }
        }
        /// <summary>
        /// Gets or sets the complex model instance that will be displayed in the complex model control.
        /// </summary>
        public ComplexModel ComplexModelDetails
        {
            get
            {
                return this.ctlComplexModel.SourceModel;
            }
            set
            {
                // Replaces what the complex editor shows; like the simple counterpart it changes
                // no state flags.
                this.ctlComplexModel.SourceModel = value;
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Gets the <see cref="ModelOverview"/> instance that is associated with the 
        /// currently selected <see cref="ModelOverviewControl.dgvSimpleModels"/> row.
        /// </summary>
        /// <returns>The <see cref="ModelOverview"/> instance for the selected row; otherwise, <c>NULL</c>.</returns>
        private ModelOverview GetSelectedSimpleModelOverview()
        {
            // CurrentRow is null when the grid is empty or has no current cell; the cast holds
            // because every bound item comes from the ModelOverview BindingList.
            if (this.dgvSimpleModels.CurrentRow != null) return ((ModelOverview)(this.dgvSimpleModels.CurrentRow.DataBoundItem));
            return null;
        }
        /// <summary>
        /// Gets the <see cref="ModelOverview"/> instance that is associated with the 
        /// currently selected <see cref="ModelOverviewControl.dgvComplexModels"/> row.
        /// </summary>
        /// <returns>The <see cref="ModelOverview"/> instance for the selected row; otherwise, <c>NULL</c>.</returns>
        private ModelOverview GetSelectedComplexModelOverview()
        {
            // Same lookup for the complex grid, returning null when no row is current.
            if (this.dgvComplexModels.CurrentRow != null) return ((ModelOverview)(this.dgvComplexModels.CurrentRow.DataBoundItem));
            return null;
        }
        /// <summary>
        /// Begins the process of adding a new <see cref="SimpleModel"/> to the collection using the <see cref="ModelOverviewControl"/> 
        /// overview window.
        /// </summary>
        private void AddSimpleModelOverview()
        {
            //Prepare to add a new simple model...
            this.AddingSimpleModel = true;
            // Adding is set before Editing, so handlers of SimpleModelEditing, raised by this
            // assignment, already see AddingSimpleModel as true.
            this.EditingSimpleModel = true;

            //Create a new, empty instance of a simple model for the simple model control.
            this.ctlSimpleModel.SourceModel = new SimpleModel
            {
                BackendID = -1,
                ID = "NewModel",
            };
        }
        /// <summary>
        /// Removes the currently selected simple model from the overview window.
        /// </summary>
        private void RemoveSimpleModelOverview()
        {
            // This overview's ID is compared with each child's ModelBackendID below, so it holds
            // the backend ID of the simple model.
            ModelOverview simpleModelOverview = this.GetSelectedSimpleModelOverview();

            //Do the simple model check first...
            Boolean bInUse = false;
            List<String> oComplexModelsIdsWithSimpleModel = new List<String>();
            ICollection<ComplexModel> oComplexModels = new List<ComplexModel>();
            // Every removal reloads all complex models from the database over a connection built
            // from the current settings; if the load returns false, bInUse stays false and removal
            // goes straight to the confirmation prompt.
            if (CoreRoutines.LoadComplexModelsFromDB(oComplexModels,
                new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusDatabaseConnectionString), null))
            {
                foreach (var oComplexModel in oComplexModels)
                {
                    // The break ends only this inner loop, so each complex model is listed at most
                    // once while all are still scanned; for example, simple ID 7 used twice in "A"
                    // and once in "B" yields "A" then "B".
                    foreach (var oChildModelDetail in oComplexModel.Models)
                    {
                        if (oChildModelDetail.ModelBackendID == simpleModelOverview.ID)
                        {
                            bInUse = true;
                            oComplexModelsIdsWithSimpleModel.Add(oComplexModel.ID);
                            break;
                        }
                    }
                }
            }

            // A simple model referenced by any complex model is never removed here; the user has
            // to remove the references first.
            if (!bInUse) //If it's not in use...
            {
                if (MessageBox.Show(
                    this,
                    "Are you sure you want to remove the simple model \"" + simpleModelOverview.Name + "\"?",
                    "Confirm Removal",
                    MessageBoxButtons.YesNo) == DialogResult.Yes)
                    if (simpleModelOverview != null)
                    {
                        // Removing from the bound list drops the grid row before handlers of
                        // SimpleModelRemoved run, so they see the list without it.
                        SimpleModelsSource.Remove(simpleModelOverview);
                        this.OnSimpleModelRemoved(simpleModelOverview);
                        // Refresh runs after removal; because the removed ID is no longer in the
                        // list, the restore loop finds no match and leaves the current row
                        // wherever the grid moved it.
                        this.OnSimpleModelsRefreshRequested();
                    }
            }
            else //If it IS in use, displays a message indicating which complex model(s) are using it.
            {
                // The referencing complex model IDs are joined with CRLF, one per line, after the
                // explanation.
                MessageBox.Show(
                    this,
                    "Cannot remove the simple model \"" + simpleModelOverview.Name + "\" because it is currently being used in " +
                    "one or more complex models.  Please remove the references in the complex model before trying to remove " +
                    "a simple model.\r\n\r\n" + "Complex models referencing simple model:\r\n" +
                    String.Join("\r\n", oComplexModelsIdsWithSimpleModel.ToArray()),
                    "Simple Model Validation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Prepares the UI for editing the currently selected <see cref="SimpleModel"/> 
        /// in the <see cref="ModelOverviewControl"/> overview window.
        /// </summary>
        private void EditSimpleModel()
        {
            // Only flips the flag. Permission is checked by the callers: the Edit button is
            // enabled only when editing is allowed, and the double-click handler tests the flag
            // itself.
            this.EditingSimpleModel = true;
        }
        /// <summary>
        /// Nothing is stored here. If the editor's validation fails, nothing changes and editing
        /// stays on, which PromptToSaveOrCancelIfEditingModel detects afterwards.
        /// </summary>
        private void SaveSimpleModel()
        {
            if (this.ctlSimpleModel.RunValidation())
            {
                // SimpleModelSaved is raised while Editing and Adding are still true, so a handler
                // can tell a new model from an update. The refresh then reselects the previous
                // row.
                this.OnSimpleModelSaved();
                this.OnSimpleModelsRefreshRequested();
                // Turning editing off raises SimpleModelEditingCompleted and re-enables the grid;
                // Adding is cleared next so the following call may request details.
                this.EditingSimpleModel = false;
                this.AddingSimpleModel = false;
                // With Adding now false, this requests details of the selected row so the editor
                // shows the stored version. The refresh above skipped that request because Adding
                // was still true.
                this.LoadSimpleModelDetails();
            }
        }
        private void CancelSimpleModel()
        {
            // Adding is cleared before the refresh, so its LoadSimpleModelDetails call can request
            // the selected row's details and replace the discarded edits; with no selection, the
            // editor is cleared instead.
            this.AddingSimpleModel = false;
            this.EditingSimpleModel = false;
            this.OnSimpleModelsRefreshRequested();
        }

        /// <summary>
        /// Displays detailed information about a specific simple model instance in the <see cref="ModelOverviewControl"/> overview window.
        /// </summary>
        private void LoadSimpleModelDetails()
        {
            ModelOverview oCurrentElement = this.GetSelectedSimpleModelOverview();
            // Edit needs both a selected row and permission, while Remove and Copy need only a
            // selected row.
            Boolean bEnableControls = (oCurrentElement != null);

            this.btnEditSimpleModel.Enabled = bEnableControls && this.AllowSimpleModelEditing;
            this.btnRemoveSimpleModel.Enabled = bEnableControls;
            this.btnCopySimpleModel.Enabled = bEnableControls;

            // Details are requested only for a selected row and only when not adding, so a new
            // model in the editor is not overwritten by the row's data.
            if (bEnableControls)
                if (!this.AddingSimpleModel)
                    this.OnSimpleModelDetailsRequested(oCurrentElement);
        }


        /// <summary>
        /// Begins the process of adding a new <see cref="ComplexModel"/> to the collection using the <see cref="ModelOverviewControl"/> overview window.
        /// </summary>
        private void AddComplexModelOverview()
        {
            //Prepare to add a new complex model...
            this.AddingComplexModel = true;
            // Adding before Editing, for the same reason as in the simple case:
            // ComplexModelEditing handlers already see AddingComplexModel true.
            this.EditingComplexModel = true;

            //Create a new, empty instance of a complex model for the complex model control.
            this.ctlComplexModel.SourceModel = new ComplexModel
            {
                BackendID = -1,
                ID = "NewComplexModel",
            };
        }

        /// <summary>
        /// Removes the currently selected complex model from the overview window.
        /// </summary>
        private void RemoveComplexModelOverview()
        {
            // Unlike simple models, complex models get no usage check; only the confirmation
            // prompt stands before removal.
            ModelOverview complexModelOverview = this.GetSelectedComplexModelOverview();
            if (MessageBox.Show(
                this,
                "Are you sure you want to remove the complex model \"" + complexModelOverview.Name + "\"?",
                "Confirm Removal",
                MessageBoxButtons.YesNo) == DialogResult.Yes)
                if (complexModelOverview != null)
                {
                    // The grid row goes with the list item, then ComplexModelRemoved carries the
                    // removed overview and a refresh follows.
                    this.ComplexModelsSource.Remove(complexModelOverview);
                    this.OnComplexModelRemoved(complexModelOverview);
                    this.OnComplexModelsRefreshRequested();
                }
        }
        /// <summary>
        /// Prepares the UI for editing the currently selected <see cref="ComplexModel"/> 
        /// in the <see cref="ModelOverviewControl"/> overview window.
        /// </summary>
        private void EditComplexModel()
        {
            // Enters complex edit mode; permission is checked by the Edit button's enabled state
            // and by the double-click handler.
            this.EditingComplexModel = true;
        }
        private void SaveComplexModel()
        {
            // On failed validation nothing changes and the complex editor stays in edit mode.
            if (this.ctlComplexModel.RunValidation())
            {
                // The order mirrors SaveSimpleModel: raise Saved while the flags are still set,
                // refresh, clear Editing then Adding, and finally request details for the
                // reselected row.
                this.OnComplexModelSaved();
                this.OnComplexModelsRefreshRequested();
                this.EditingComplexModel = false;
                this.AddingComplexModel = false;
                this.LoadComplexModelDetails();
            }
        }
        private void CancelComplexModel()
        {
            // Clearing Adding first lets the refresh's details request reload the selected complex
            // model over the discarded edits.
            this.AddingComplexModel = false;
            this.EditingComplexModel = false;
            this.OnComplexModelsRefreshRequested();
        }
        /// <summary>
        /// Displays detailed information about a specific complex model instance in the <see cref="ModelOverviewControl"/> 
        /// overview window.
        /// </summary>
        private void LoadComplexModelDetails()
        {
            ModelOverview oCurrentElement = this.GetSelectedComplexModelOverview();
            // As on the simple tab: Edit needs selection plus permission, Remove and Copy need
            // selection only, and no details are requested while adding.
            Boolean bEnableControls = (oCurrentElement != null);

            this.btnEditComplexModel.Enabled = bEnableControls && this.AllowComplexModelEditing;
            this.btnRemoveComplexModel.Enabled = bEnableControls;
            this.btnCopyComplexModel.Enabled = bEnableControls;

            if (bEnableControls)
                if (!this.AddingComplexModel)
                    this.OnComplexModelDetailsRequested(oCurrentElement);
        }
        #region Protected Methods
        /// <summary>
        /// Performs actions when the <see cref="EditingSimpleModel"/> property changes.
        /// </summary>
        protected virtual void OnEditingSimpleModelChanged()
        {
            // Keeps three parts in step: the editor is writable, the listing panel is disabled so
            // the selection cannot change mid-edit, and only then is the Save/Cancel toolbar
            // enabled. The designer values match the initial false state.
            this.ctlSimpleModel.ReadOnly = !this.EditingSimpleModel;
            this.pnlSimpleModelListing.Enabled = !this.EditingSimpleModel;
            this.tsSimpleModelActions.Enabled = this.EditingSimpleModel;
            // The event goes out after the UI has been switched, so handlers see the final enabled
            // states.
            if (this.EditingSimpleModel)
                this.OnSimpleModelEditing();
            else
                this.OnSimpleModelEditingCompleted();
        }
        /// <summary>
        /// Performs actions when the <see cref="AddingSimpleModel"/> property changes.
        /// </summary>
        protected virtual void OnAddingSimpleModelChanged()
        {
            //Nothing at this point.
        }
        /// <summary>
        /// Performs actions when the <see cref="EditingComplexModel"/> property changes.
        /// </summary>
        protected virtual void OnEditingComplexModelChanged()
        {
            // Same three-way toggle for the complex tab; the designer starts the complex editor
            // read-only and its action strip disabled.
            this.ctlComplexModel.ReadOnly = !this.EditingComplexModel;
            this.pnlComplexModelListing.Enabled = !this.EditingComplexModel;
            this.tsComplexModelActions.Enabled = this.EditingComplexModel;
            if (this.EditingComplexModel)
                this.OnComplexModelEditing();
            else
                this.OnComplexModelEditingCompleted();
        }
        /// <summary>
        /// Performs actions when the <see cref="AddingComplexModel"/> property changes.
        /// </summary>
        protected virtual void OnAddingComplexModelChanged()
        {
            //Nothing at this point.
        }

        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.SimpleModelsRefreshRequested"/> event.
        /// </summary>
        protected virtual void OnSimpleModelsRefreshRequested()
        {
            // The selected ID is captured before handlers rebuild the list; -1 marks no selection,
            // so any negative ID is treated as no selection too.
            int nPreviousId = -1;
            if (this.dgvSimpleModels.CurrentRow != null)
                nPreviousId = ((ModelOverview)(this.dgvSimpleModels.CurrentRow.DataBoundItem)).ID;

            // Handlers are expected to refill SimpleModelsSource. Without a handler the list is
            // left unchanged and only the reselect below runs.
            if (this.SimpleModelsRefreshRequested != null)
                this.SimpleModelsRefreshRequested(this, new EventArgs());

            if (nPreviousId >= 0)
            {
                // For example, if row ID 12 was current and the refilled list puts 12 third, the
                // third row's first cell becomes current. If 12 is gone, nothing is reselected and
                // no details are loaded.
                foreach (DataGridViewRow oRow in this.dgvSimpleModels.Rows)
                {
                    if (((ModelOverview)(oRow.DataBoundItem)).ID == nPreviousId)
                    {
                        this.dgvSimpleModels.CurrentCell = oRow.Cells[0];
                        // Setting CurrentCell in code does not load details, because the
                        // CurrentCellChanged handler acts only while the grid has focus; so this
                        // call is made explicitly.
                        this.LoadSimpleModelDetails();
                        break;
                    }
                }
            }
            else
            {
                // With no prior selection the editor is cleared. The next call requests details if
                // the refilled grid now has a current row; otherwise it disables Edit, Remove and
                // Copy.
                this.ctlSimpleModel.SourceModel = null;
                this.LoadSimpleModelDetails();
            }
        }
        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.SimpleModelAdded"/> event.
        /// </summary>
        protected virtual void OnSimpleModelAdded(ModelOverview SourceModel)
        {
            // With no subscribers this does nothing; the same null-check pattern is used by every
            // raiser below.
            if (this.SimpleModelAdded != null)
                this.SimpleModelAdded(this, new ModelOverviewActionEventArgs(SourceModel));
        }
        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.SimpleModelRemoved"/> event.
        /// </summary>
        protected virtual void OnSimpleModelRemoved(ModelOverview SourceModel)
        {
            // The removed overview travels in ModelOverviewActionEventArgs so handlers know which
            // item to delete.
            if (this.SimpleModelRemoved != null)
                this.SimpleModelRemoved(this, new ModelOverviewActionEventArgs(SourceModel));
        }
        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.SimpleModelEditing"/> event.
        /// </summary>
        protected virtual void OnSimpleModelEditing()
        {
            if (this.SimpleModelEditing != null)
                this.SimpleModelEditing(this, new EventArgs());
        }
        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.SimpleModelEditingCompleted"/> event.
        /// </summary>
        protected virtual void OnSimpleModelEditingCompleted()
        {
            if (this.SimpleModelEditingCompleted != null)
                this.SimpleModelEditingCompleted(this, new EventArgs());
        }
        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.SimpleModelSaved"/> event.
        /// </summary>
        protected virtual void OnSimpleModelSaved()
        {
            if (this.SimpleModelSaved != null)
                this.SimpleModelSaved(this, new EventArgs());
        }
        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.SimpleModelDetailsRequested"/> event.
        /// </summary>
        protected virtual void OnSimpleModelDetailsRequested(ModelOverview SourceModel)
        {
            // Handlers receive the selected overview and are expected to load the full model, for
            // instance through SimpleModelDetails.
            if (this.SimpleModelDetailsRequested != null)
                this.SimpleModelDetailsRequested(this, new ModelOverviewActionEventArgs(SourceModel));
        }

        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.ComplexModelsRefreshRequested"/> event.
        /// </summary>
        protected virtual void OnComplexModelsRefreshRequested()
        {
            // Mirrors the simple refresh: remember the current complex row's ID, let handlers
            // refill the list, then reselect by ID or clear the editor.
            int nPreviousId = -1;
            if (this.dgvComplexModels.CurrentRow != null)
                nPreviousId = ((ModelOverview)(this.dgvComplexModels.CurrentRow.DataBoundItem)).ID;

            if (this.ComplexModelsRefreshRequested != null)
                this.ComplexModelsRefreshRequested(this, new EventArgs());

            if (nPreviousId >= 0)
            {
                foreach (DataGridViewRow oRow in this.dgvComplexModels.Rows)
                {
                    if (((ModelOverview)(oRow.DataBoundItem)).ID == nPreviousId)
                    {
                        // Selecting the first cell makes the matching row current; details are
                        // then loaded explicitly, since the focus-gated handler does not react to
                        // code.
                        this.dgvComplexModels.CurrentCell = oRow.Cells[0];
                        this.LoadComplexModelDetails();
                        break;
                    }
                }
            }
            else
            {
                // No prior selection, so the complex editor is emptied before the button states
                // are recomputed.
                this.ctlComplexModel.SourceModel = null;
                this.LoadComplexModelDetails();
            }
        }
        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.ComplexModelAdded"/> event.
        /// </summary>
        protected virtual void OnComplexModelAdded(ModelOverview SourceModel)
        {
            if (this.ComplexModelAdded != null)
                this.ComplexModelAdded(this, new ModelOverviewActionEventArgs(SourceModel));
        }
        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.ComplexModelRemoved"/> event.
        /// </summary>
        protected virtual void OnComplexModelRemoved(ModelOverview SourceModel)
        {
            if (this.ComplexModelRemoved != null)
                this.ComplexModelRemoved(this, new ModelOverviewActionEventArgs(SourceModel));
        }
        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.ComplexModelEditing"/> event.
        /// </summary>
        protected virtual void OnComplexModelEditing()
        {
            if (this.ComplexModelEditing != null)
                this.ComplexModelEditing(this, new EventArgs());
        }
        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.ComplexModelEditingCompleted"/> event.
        /// </summary>
        protected virtual void OnComplexModelEditingCompleted()
        {
            if (this.ComplexModelEditingCompleted != null)
                this.ComplexModelEditingCompleted(this, new EventArgs());
        }
        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.ComplexModelSaved"/> event.
        /// </summary>
        protected virtual void OnComplexModelSaved()
        {
            if (this.ComplexModelSaved != null)
                this.ComplexModelSaved(this, new EventArgs());
        }
        /// <summary>
        /// Raises the <see cref="ModelOverviewControl.ComplexModelDetailsRequested"/> event.
        /// </summary>
        protected virtual void OnComplexModelDetailsRequested(ModelOverview SourceModel)
        {
            // Carries the selected complex overview so the handler can fill ComplexModelDetails.
            if (this.ComplexModelDetailsRequested != null)
                this.ComplexModelDetailsRequested(this, new ModelOverviewActionEventArgs(SourceModel));
        }
        /// <summary>
        /// Performs actions when the <see cref="AllowSimpleModelEditing"/> property changes.
        /// </summary>
        protected virtual void OnAllowSimpleModelEditingStateChanged()
        {
            // Sets Edit straight from the permission flag without looking at the selection; the
            // next LoadSimpleModelDetails recomputes it from both.
            this.btnEditSimpleModel.Enabled = this.AllowSimpleModelEditing;
            if (this.AllowSimpleModelEditingStateChanged != null)
                this.AllowSimpleModelEditingStateChanged(this, new EventArgs());
        }
        /// <summary>
        /// Performs actions when the <see cref="AllowComplexModelEditing"/> property changes.
        /// </summary>
        protected virtual void OnAllowComplexModelEditingStateChanged()
        {
            // As for simple models, only permission decides this value until
            // LoadComplexModelDetails recomputes it with the selection.
            this.btnEditComplexModel.Enabled = this.AllowComplexModelEditing;
            if (this.AllowComplexModelEditingStateChanged != null)
                this.AllowComplexModelEditingStateChanged(this, new EventArgs());
        }
        #endregion
        #endregion

        #region Control Events Handling Code

        /// <summary>
        /// Handles the <see cref="UserControl.Load"/> event for this control.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            // The base call goes first so Load subscribers run. Then both lists are filled through
            // the refresh events, and the simple tab's buttons are set because it is the starting
            // tab.
            base.OnLoad(e);
            this.OnSimpleModelsRefreshRequested();
            this.OnComplexModelsRefreshRequested();
            this.LoadSimpleModelDetails();
        }

        private void btnCopySimpleModel_Click(object sender, EventArgs e)
        {
            // The copy starts from the model instance the editor currently holds, not from the
            // grid row.
            SimpleModel copyModel = this.ctlSimpleModel.SourceModel;
            // The editor is detached, the backend ID set to the -1 placeholder used for new
            // models, add/edit mode entered, and the model assigned back, so the editor receives
            // it again in edit mode.
            this.ctlSimpleModel.SourceModel = null;
            copyModel.BackendID = -1;
            this.AddingSimpleModel = true;
            this.EditingSimpleModel = true;
            this.ctlSimpleModel.SourceModel = copyModel;
        }

        private void btnAddSimpleModel_Click(object sender, EventArgs e)
        {
            this.AddSimpleModelOverview();
        }

        private void btnRemoveSimpleModel_Click(object sender, EventArgs e)
        {
            this.RemoveSimpleModelOverview();
        }

        private void btnEditSimpleModel_Click(object sender, EventArgs e)
        {
            this.EditSimpleModel();
        }

        private void btnSaveSimpleModel_Click(object sender, EventArgs e)
        {
            this.SaveSimpleModel();
        }

        private void btnCancelSimpleModel_Click(object sender, EventArgs e)
        {
            this.CancelSimpleModel();
        }

        private void dgvSimpleModels_CurrentCellChanged(object sender, EventArgs e)
        {
            // Only changes made while the grid has focus, that is by the user, load details;
            // refresh and rebinding changes are handled by explicit calls.
            if (this.dgvSimpleModels.Focused)
                this.LoadSimpleModelDetails();
        }

        private void dgvSimpleModels_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // RowIndex -1 is the header row, so header double-clicks are ignored. The permission
            // check is needed because a double-click bypasses the Edit button's enabled state.
            if (e.RowIndex >= 0 && this.AllowSimpleModelEditing)
                this.EditSimpleModel();
        }

        private void btnCopyComplexModel_Click(object sender, EventArgs e)
        {
            // Same copy sequence as on the simple tab, for the model held by the complex editor.
            ComplexModel copyModel = this.ctlComplexModel.SourceModel;
            this.ctlComplexModel.SourceModel = null;
            copyModel.BackendID = -1;
            this.AddingComplexModel = true;
            this.EditingComplexModel = true;
            this.ctlComplexModel.SourceModel = copyModel;
        }

        private void btnAddComplexModel_Click(object sender, EventArgs e)
        {
            this.AddComplexModelOverview();
        }

        private void btnRemoveComplexModel_Click(object sender, EventArgs e)
        {
            this.RemoveComplexModelOverview();
        }

        private void btnEditComplexModel_Click(object sender, EventArgs e)
        {
            this.EditComplexModel();
        }

        private void btnSaveComplexModel_Click(object sender, EventArgs e)
        {
            this.SaveComplexModel();
        }

        private void btnCancelComplexModel_Click(object sender, EventArgs e)
        {
            this.CancelComplexModel();
        }

        private void dgvComplexModels_CurrentCellChanged(object sender, EventArgs e)
        {
            // Focus gating as on the simple grid, so only user selection changes request complex
            // details.
            if (this.dgvComplexModels.Focused)
                this.LoadComplexModelDetails();
        }

        private void dgvComplexModels_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // Header double-clicks are ignored, and editing starts only when complex editing is
            // allowed.
            if (e.RowIndex >= 0 && this.AllowComplexModelEditing)
                this.EditComplexModel();
        }

        private void tcMain_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Setting SelectedTab back in the cancel path fires this handler again; this return
            // stops that re-entry from prompting a second time.
            if (this.tcMain.SelectedTab == m_oCurrentlySelectedTab)
            {
                return;
            }

            // Passing false limits the prompt to Yes/No; a Cancel here can only come from a save
            // that failed validation, and the tab switch is then undone.
            if (this.PromptToSaveOrCancelIfEditingModel(false) == DialogResult.Cancel)
            {
                this.tcMain.SelectedTab = m_oCurrentlySelectedTab;
                return;
            }

            // The tracker changes only after the prompt succeeds, so a failed save reverts to the
            // last accepted tab.
            m_oCurrentlySelectedTab = this.tcMain.SelectedTab;
            // Matches the tab page Name strings set in the designer code; renaming a tab page
            // means updating these cases too.
            switch (this.tcMain.SelectedTab.Name)
            {
                case "tpSimpleModels":
                    this.LoadSimpleModelDetails();
                    break;
                case "tpComplexModels":
                    this.LoadComplexModelDetails();
                    break;
            }
        }

        /// <summary>
        /// Prompts the user to save or cancel any active editing changes.
        /// </summary>
        /// <param name="BeforeApplicationExit">Indicates whether this method being called before the editor closes.</param>
        /// <returns>The dialog result obtained from the operation.</returns>
        public DialogResult PromptToSaveOrCancelIfEditingModel(bool BeforeApplicationExit)
        {
            // Yes is the default when nothing is being edited, so callers go ahead. Because of the
            // else-if, at most one tab's edit is handled per call, with the simple tab checked
            // first.
            DialogResult oDialogResult = DialogResult.Yes;
            // Cancel is offered only before exit, so the user can stop the close; a tab switch
            // offers only save or discard.
            var oMessageBoxButtons = BeforeApplicationExit ? MessageBoxButtons.YesNoCancel : MessageBoxButtons.YesNo; ;
            if (this.EditingSimpleModel)
            {
                var s = BeforeApplicationExit ? "You are currently editing a simple model.  Do you want to save your changes before you close?" :
                    "You are currently editing a simple model.  Do you want to save your changes?";
                oDialogResult = MessageBox.Show(this, s,
                    "Save", oMessageBoxButtons, MessageBoxIcon.Question);
                switch (oDialogResult)
                {
                    case DialogResult.Yes:
                        this.SaveSimpleModel();
                        // if still editing, there were validation errors and they requested to stay in the editor
                        if (this.EditingSimpleModel)
                        {
                            // say they canceled
                            oDialogResult = DialogResult.Cancel;
                        }
                        break;
                    case DialogResult.No:
                        // Discarding goes through CancelSimpleModel, which leaves edit mode and
                        // refreshes so the stored details replace the edits.
                        this.CancelSimpleModel();
                        break;
                }
            }
            else if (this.EditingComplexModel)
            {
                var s = BeforeApplicationExit ? "You are currently editing a complex model.  Do you want to save your changes before you close?" :
                    "You are currently editing a complex model.  Do you want to save your changes?";
                oDialogResult = MessageBox.Show(this, s,
                    "Save", oMessageBoxButtons, MessageBoxIcon.Question);
                switch (oDialogResult)
                {
                    case DialogResult.Yes:
                        this.SaveComplexModel();
                        // if still editing, there were validation errors and they requested to stay in the editor
                        if (this.EditingComplexModel)
                        {
                            // say they canceled
                            oDialogResult = DialogResult.Cancel;
                        }
                        break;
                    case DialogResult.No:
                        // Discarding here leaves complex edit mode and reloads the stored version
                        // through the refresh.
                        this.CancelComplexModel();
                        break;
                }
            }
            // Yes means saved or nothing was being edited, No means changes were discarded, and
            // Cancel means the user cancelled or the save failed validation.
            return oDialogResult;
        }



        #endregion

        #region UI Initialization Code

        private System.ComponentModel.IContainer components;
        private ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls.ModelControl ctlSimpleModel;
        private System.Windows.Forms.Panel pnlComplexModelListing;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.DataGridView dgvComplexModels;
        private System.Windows.Forms.ToolStrip toolStrip3;
        private System.Windows.Forms.ToolStripButton btnAddComplexModel;
        private System.Windows.Forms.ToolStripButton btnRemoveComplexModel;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.SplitContainer splitContainer2;
        private System.Windows.Forms.ToolStrip tsComplexModelActions;
        private System.Windows.Forms.ToolStripButton btnSaveComplexModel;
        private System.Windows.Forms.TabPage tpComplexModels;
        private System.Windows.Forms.TabPage tpSimpleModels;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Panel pnlSimpleModelListing;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.DataGridView dgvSimpleModels;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton btnAddSimpleModel;
        private System.Windows.Forms.ToolStripButton btnRemoveSimpleModel;
        private System.Windows.Forms.ToolStrip tsSimpleModelActions;
        private System.Windows.Forms.ToolStripButton btnSaveSimpleModel;
        private System.Windows.Forms.TabControl tcMain;
        private ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls.ComplexModelControl ctlComplexModel;
        private System.Windows.Forms.DataGridViewTextBoxColumn colmSimpleModelID;
        private System.Windows.Forms.DataGridViewTextBoxColumn colmSimpleModelName;
        private System.Windows.Forms.DataGridViewTextBoxColumn colmComplexModelID;
        private System.Windows.Forms.DataGridViewTextBoxColumn colmComplexModelName;
        private System.Windows.Forms.ToolStripButton btnEditSimpleModel;
        private System.Windows.Forms.ToolStripButton btnCancelSimpleModel;
        private System.Windows.Forms.ToolStripButton btnEditComplexModel;
        private System.Windows.Forms.ToolStripButton btnCancelComplexModel;
        private System.Windows.Forms.ToolStripButton btnCopySimpleModel;
        private System.Windows.Forms.ToolStripButton btnCopyComplexModel;

        /// <summary>
        /// Override to allow for disposing of custom resources at appropriate times.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The components container is disposed only on an explicit dispose; the base call then
            // disposes the child controls.
            if (disposing) if (this.components != null) this.components.Dispose();
            base.Dispose(disposing);
        }
        /// <summary>
        /// Each tab holds a split container with a fixed-width left listing (toolbar and grid) and,
        /// on the right, the editor under its Save/Cancel strip. Both grids are read-only and
        /// single full-row select, with no user adds or deletes, so rows change only through the
        /// bound lists.
        /// </summary>
        private void InitializeComponent()
        {
            this.pnlComplexModelListing = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.dgvComplexModels = new System.Windows.Forms.DataGridView();
            this.colmComplexModelID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colmComplexModelName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.toolStrip3 = new System.Windows.Forms.ToolStrip();
            this.btnAddComplexModel = new System.Windows.Forms.ToolStripButton();
            this.btnEditComplexModel = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveComplexModel = new System.Windows.Forms.ToolStripButton();
            this.btnCopyComplexModel = new System.Windows.Forms.ToolStripButton();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.splitContainer2 = new System.Windows.Forms.SplitContainer();
            this.ctlComplexModel = new ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls.ComplexModelControl();
            this.tsComplexModelActions = new System.Windows.Forms.ToolStrip();
            this.btnSaveComplexModel = new System.Windows.Forms.ToolStripButton();
            this.btnCancelComplexModel = new System.Windows.Forms.ToolStripButton();
            this.tpComplexModels = new System.Windows.Forms.TabPage();
            this.tpSimpleModels = new System.Windows.Forms.TabPage();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.pnlSimpleModelListing = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.dgvSimpleModels = new System.Windows.Forms.DataGridView();
            this.colmSimpleModelID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colmSimpleModelName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.btnAddSimpleModel = new System.Windows.Forms.ToolStripButton();
            this.btnEditSimpleModel = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveSimpleModel = new System.Windows.Forms.ToolStripButton();
            this.btnCopySimpleModel = new System.Windows.Forms.ToolStripButton();
            this.ctlSimpleModel = new ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls.ModelControl();
            this.tsSimpleModelActions = new System.Windows.Forms.ToolStrip();
            this.btnSaveSimpleModel = new System.Windows.Forms.ToolStripButton();
            this.btnCancelSimpleModel = new System.Windows.Forms.ToolStripButton();
            this.tcMain = new System.Windows.Forms.TabControl();
            this.pnlComplexModelListing.SuspendLayout();
            this.panel4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvComplexModels)).BeginInit();
            this.toolStrip3.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.splitContainer2.Panel1.SuspendLayout();
            this.splitContainer2.Panel2.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            this.tsComplexModelActions.SuspendLayout();
            this.tpComplexModels.SuspendLayout();
            this.tpSimpleModels.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.pnlSimpleModelListing.SuspendLayout();
            this.panel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSimpleModels)).BeginInit();
            this.toolStrip1.SuspendLayout();
            this.tsSimpleModelActions.SuspendLayout();
            this.tcMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlComplexModelListing
            // 
            this.pnlComplexModelListing.Controls.Add(this.panel4);
            this.pnlComplexModelListing.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlComplexModelListing.Location = new System.Drawing.Point(3, 16);
            this.pnlComplexModelListing.Name = "pnlComplexModelListing";
            this.pnlComplexModelListing.Size = new System.Drawing.Size(225, 747);
            this.pnlComplexModelListing.TabIndex = 0;
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.dgvComplexModels);
            this.panel4.Controls.Add(this.toolStrip3);
            this.panel4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel4.Location = new System.Drawing.Point(0, 0);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(225, 747);
            this.panel4.TabIndex = 1;
            // 
            // dgvComplexModels
            // 
            this.dgvComplexModels.AllowUserToAddRows = false;
            this.dgvComplexModels.AllowUserToDeleteRows = false;
            this.dgvComplexModels.AllowUserToResizeRows = false;
            this.dgvComplexModels.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvComplexModels.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvComplexModels.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colmComplexModelID,
            this.colmComplexModelName});
            this.dgvComplexModels.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvComplexModels.Location = new System.Drawing.Point(0, 25);
            this.dgvComplexModels.MultiSelect = false;
            this.dgvComplexModels.Name = "dgvComplexModels";
            this.dgvComplexModels.ReadOnly = true;
            this.dgvComplexModels.RowHeadersVisible = false;
            this.dgvComplexModels.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvComplexModels.Size = new System.Drawing.Size(225, 722);
            this.dgvComplexModels.TabIndex = 0;
            this.dgvComplexModels.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvComplexModels_CellMouseDoubleClick);
            this.dgvComplexModels.CurrentCellChanged += new System.EventHandler(this.dgvComplexModels_CurrentCellChanged);
            // 
            // colmComplexModelID
            // 
            this.colmComplexModelID.DataPropertyName = "ID";
            this.colmComplexModelID.HeaderText = "ID";
            this.colmComplexModelID.Name = "colmComplexModelID";
            this.colmComplexModelID.ReadOnly = true;
            // 
            // colmComplexModelName
            // 
            this.colmComplexModelName.DataPropertyName = "Name";
            this.colmComplexModelName.FillWeight = 300F;
            this.colmComplexModelName.HeaderText = "Name";
            this.colmComplexModelName.Name = "colmComplexModelName";
            this.colmComplexModelName.ReadOnly = true;
            // 
            // toolStrip3
            // 
            this.toolStrip3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip3.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddComplexModel,
            this.btnEditComplexModel,
            this.btnRemoveComplexModel,
            this.btnCopyComplexModel});
            this.toolStrip3.Location = new System.Drawing.Point(0, 0);
            this.toolStrip3.Name = "toolStrip3";
            this.toolStrip3.Size = new System.Drawing.Size(225, 25);
            this.toolStrip3.TabIndex = 1;
            this.toolStrip3.Text = "toolStrip3";
            // 
            // btnAddComplexModel
            // 
            this.btnAddComplexModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPNew;
            this.btnAddComplexModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAddComplexModel.Name = "btnAddComplexModel";
            this.btnAddComplexModel.Size = new System.Drawing.Size(46, 22);
            this.btnAddComplexModel.Text = "Add";
            this.btnAddComplexModel.Click += new System.EventHandler(this.btnAddComplexModel_Click);
            // 
            // btnEditComplexModel
            // 
            this.btnEditComplexModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPEdit;
            this.btnEditComplexModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnEditComplexModel.Name = "btnEditComplexModel";
            this.btnEditComplexModel.Size = new System.Drawing.Size(45, 22);
            this.btnEditComplexModel.Text = "Edit";
            this.btnEditComplexModel.Click += new System.EventHandler(this.btnEditComplexModel_Click);
            // 
            // btnRemoveComplexModel
            // 
            this.btnRemoveComplexModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPDelete;
            this.btnRemoveComplexModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnRemoveComplexModel.Name = "btnRemoveComplexModel";
            this.btnRemoveComplexModel.Size = new System.Drawing.Size(66, 22);
            this.btnRemoveComplexModel.Text = "Remove";
            this.btnRemoveComplexModel.Click += new System.EventHandler(this.btnRemoveComplexModel_Click);
            // 
            // btnCopyComplexModel
            // 
            this.btnCopyComplexModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPCopy;
            this.btnCopyComplexModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnCopyComplexModel.Name = "btnCopyComplexModel";
            this.btnCopyComplexModel.Size = new System.Drawing.Size(52, 22);
            this.btnCopyComplexModel.Text = "Copy";
            this.btnCopyComplexModel.Click += new System.EventHandler(this.btnCopyComplexModel_Click);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.pnlComplexModelListing);
            this.groupBox2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox2.Location = new System.Drawing.Point(0, 0);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(231, 766);
            this.groupBox2.TabIndex = 0;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Models";
            // 
            // splitContainer2
            // 
            this.splitContainer2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainer2.Location = new System.Drawing.Point(3, 3);
            this.splitContainer2.Name = "splitContainer2";
            // 
            // splitContainer2.Panel1
            // 
            this.splitContainer2.Panel1.Controls.Add(this.groupBox2);
            // 
            // splitContainer2.Panel2
            // 
            this.splitContainer2.Panel2.Controls.Add(this.ctlComplexModel);
            this.splitContainer2.Panel2.Controls.Add(this.tsComplexModelActions);
            this.splitContainer2.Size = new System.Drawing.Size(1068, 766);
            this.splitContainer2.SplitterDistance = 231;
            this.splitContainer2.TabIndex = 2;
            // 
            // ctlComplexModel
            // 
            this.ctlComplexModel.CompiledModel = null;
            this.ctlComplexModel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlComplexModel.Location = new System.Drawing.Point(0, 25);
            this.ctlComplexModel.Name = "ctlComplexModel";
            this.ctlComplexModel.ParentSceneControl = null;
            this.ctlComplexModel.ReadOnly = true;
            this.ctlComplexModel.Size = new System.Drawing.Size(833, 741);
            this.ctlComplexModel.SourceModel = null;
            this.ctlComplexModel.TabIndex = 1;
            // 
            // tsComplexModelActions
            // 
            this.tsComplexModelActions.Enabled = false;
            this.tsComplexModelActions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsComplexModelActions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnSaveComplexModel,
            this.btnCancelComplexModel});
            this.tsComplexModelActions.Location = new System.Drawing.Point(0, 0);
            this.tsComplexModelActions.Name = "tsComplexModelActions";
            this.tsComplexModelActions.Size = new System.Drawing.Size(833, 25);
            this.tsComplexModelActions.TabIndex = 0;
            this.tsComplexModelActions.Text = "toolStrip4";
            // 
            // btnSaveComplexModel
            // 
            this.btnSaveComplexModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPSave;
            this.btnSaveComplexModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnSaveComplexModel.Name = "btnSaveComplexModel";
            this.btnSaveComplexModel.Size = new System.Drawing.Size(51, 22);
            this.btnSaveComplexModel.Text = "Save";
            this.btnSaveComplexModel.Click += new System.EventHandler(this.btnSaveComplexModel_Click);
            // 
            // btnCancelComplexModel
            // 
            this.btnCancelComplexModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPCancel;
            this.btnCancelComplexModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnCancelComplexModel.Name = "btnCancelComplexModel";
            this.btnCancelComplexModel.Size = new System.Drawing.Size(59, 22);
            this.btnCancelComplexModel.Text = "Cancel";
            this.btnCancelComplexModel.Click += new System.EventHandler(this.btnCancelComplexModel_Click);
            // 
            // tpComplexModels
            // 
            this.tpComplexModels.Controls.Add(this.splitContainer2);
            this.tpComplexModels.Location = new System.Drawing.Point(4, 22);
            this.tpComplexModels.Name = "tpComplexModels";
            this.tpComplexModels.Padding = new System.Windows.Forms.Padding(3);
            this.tpComplexModels.Size = new System.Drawing.Size(1074, 772);
            this.tpComplexModels.TabIndex = 1;
            this.tpComplexModels.Text = "Complex Models";
            this.tpComplexModels.UseVisualStyleBackColor = true;
            // 
            // tpSimpleModels
            // 
            this.tpSimpleModels.Controls.Add(this.splitContainer1);
            this.tpSimpleModels.Location = new System.Drawing.Point(4, 22);
            this.tpSimpleModels.Name = "tpSimpleModels";
            this.tpSimpleModels.Padding = new System.Windows.Forms.Padding(3);
            this.tpSimpleModels.Size = new System.Drawing.Size(1074, 772);
            this.tpSimpleModels.TabIndex = 0;
            this.tpSimpleModels.Text = "Simple Models";
            this.tpSimpleModels.UseVisualStyleBackColor = true;
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainer1.Location = new System.Drawing.Point(3, 3);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.groupBox1);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.ctlSimpleModel);
            this.splitContainer1.Panel2.Controls.Add(this.tsSimpleModelActions);
            this.splitContainer1.Size = new System.Drawing.Size(1068, 766);
            this.splitContainer1.SplitterDistance = 237;
            this.splitContainer1.TabIndex = 1;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.pnlSimpleModelListing);
            this.groupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox1.Location = new System.Drawing.Point(0, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(237, 766);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Models";
            // 
            // pnlSimpleModelListing
            // 
            this.pnlSimpleModelListing.Controls.Add(this.panel3);
            this.pnlSimpleModelListing.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlSimpleModelListing.Location = new System.Drawing.Point(3, 16);
            this.pnlSimpleModelListing.Name = "pnlSimpleModelListing";
            this.pnlSimpleModelListing.Size = new System.Drawing.Size(231, 747);
            this.pnlSimpleModelListing.TabIndex = 0;
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.dgvSimpleModels);
            this.panel3.Controls.Add(this.toolStrip1);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel3.Location = new System.Drawing.Point(0, 0);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(231, 747);
            this.panel3.TabIndex = 1;
            // 
            // dgvSimpleModels
            // 
            this.dgvSimpleModels.AllowUserToAddRows = false;
            this.dgvSimpleModels.AllowUserToDeleteRows = false;
            this.dgvSimpleModels.AllowUserToResizeRows = false;
            this.dgvSimpleModels.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvSimpleModels.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvSimpleModels.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colmSimpleModelID,
            this.colmSimpleModelName});
            this.dgvSimpleModels.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvSimpleModels.Location = new System.Drawing.Point(0, 25);
            this.dgvSimpleModels.MultiSelect = false;
            this.dgvSimpleModels.Name = "dgvSimpleModels";
            this.dgvSimpleModels.ReadOnly = true;
            this.dgvSimpleModels.RowHeadersVisible = false;
            this.dgvSimpleModels.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvSimpleModels.Size = new System.Drawing.Size(231, 722);
            this.dgvSimpleModels.TabIndex = 0;
            this.dgvSimpleModels.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvSimpleModels_CellMouseDoubleClick);
            this.dgvSimpleModels.CurrentCellChanged += new System.EventHandler(this.dgvSimpleModels_CurrentCellChanged);
            // 
            // colmSimpleModelID
            // 
            this.colmSimpleModelID.DataPropertyName = "ID";
            this.colmSimpleModelID.HeaderText = "ID";
            this.colmSimpleModelID.Name = "colmSimpleModelID";
            this.colmSimpleModelID.ReadOnly = true;
            // 
            // colmSimpleModelName
            // 
            this.colmSimpleModelName.DataPropertyName = "Name";
            this.colmSimpleModelName.FillWeight = 300F;
            this.colmSimpleModelName.HeaderText = "Name";
            this.colmSimpleModelName.Name = "colmSimpleModelName";
            this.colmSimpleModelName.ReadOnly = true;
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddSimpleModel,
            this.btnEditSimpleModel,
            this.btnRemoveSimpleModel,
            this.btnCopySimpleModel});
            this.toolStrip1.Location = new System.Drawing.Point(0, 0);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.Size = new System.Drawing.Size(231, 25);
            this.toolStrip1.TabIndex = 1;
            this.toolStrip1.Text = "toolStrip1";
            // 
            // btnAddSimpleModel
            // 
            this.btnAddSimpleModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPNew;
            this.btnAddSimpleModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAddSimpleModel.Name = "btnAddSimpleModel";
            this.btnAddSimpleModel.Size = new System.Drawing.Size(46, 22);
            this.btnAddSimpleModel.Text = "Add";
            this.btnAddSimpleModel.Click += new System.EventHandler(this.btnAddSimpleModel_Click);
            // 
            // btnEditSimpleModel
            // 
            this.btnEditSimpleModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPEdit;
            this.btnEditSimpleModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnEditSimpleModel.Name = "btnEditSimpleModel";
            this.btnEditSimpleModel.Size = new System.Drawing.Size(45, 22);
            this.btnEditSimpleModel.Text = "Edit";
            this.btnEditSimpleModel.Click += new System.EventHandler(this.btnEditSimpleModel_Click);
            // 
            // btnRemoveSimpleModel
            // 
            this.btnRemoveSimpleModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPDelete;
            this.btnRemoveSimpleModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnRemoveSimpleModel.Name = "btnRemoveSimpleModel";
            this.btnRemoveSimpleModel.Size = new System.Drawing.Size(66, 22);
            this.btnRemoveSimpleModel.Text = "Remove";
            this.btnRemoveSimpleModel.Click += new System.EventHandler(this.btnRemoveSimpleModel_Click);
            // 
            // btnCopySimpleModel
            // 
            this.btnCopySimpleModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPCopy;
            this.btnCopySimpleModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnCopySimpleModel.Name = "btnCopySimpleModel";
            this.btnCopySimpleModel.Size = new System.Drawing.Size(52, 22);
            this.btnCopySimpleModel.Text = "Copy";
            this.btnCopySimpleModel.Click += new System.EventHandler(this.btnCopySimpleModel_Click);
            // 
            // ctlSimpleModel
            // 
            this.ctlSimpleModel.CompiledModel = null;
            this.ctlSimpleModel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlSimpleModel.Location = new System.Drawing.Point(0, 25);
            this.ctlSimpleModel.Name = "ctlSimpleModel";
            this.ctlSimpleModel.ParentSceneControl = null;
            this.ctlSimpleModel.ReadOnly = true;
            this.ctlSimpleModel.Size = new System.Drawing.Size(827, 741);
            this.ctlSimpleModel.SourceModel = null;
            this.ctlSimpleModel.TabIndex = 1;
            // 
            // tsSimpleModelActions
            // 
            this.tsSimpleModelActions.Enabled = false;
            this.tsSimpleModelActions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsSimpleModelActions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnSaveSimpleModel,
            this.btnCancelSimpleModel});
            this.tsSimpleModelActions.Location = new System.Drawing.Point(0, 0);
            this.tsSimpleModelActions.Name = "tsSimpleModelActions";
            this.tsSimpleModelActions.Size = new System.Drawing.Size(827, 25);
            this.tsSimpleModelActions.TabIndex = 0;
            this.tsSimpleModelActions.Text = "toolStrip2";
            // 
            // btnSaveSimpleModel
            // 
            this.btnSaveSimpleModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPSave;
            this.btnSaveSimpleModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnSaveSimpleModel.Name = "btnSaveSimpleModel";
            this.btnSaveSimpleModel.Size = new System.Drawing.Size(51, 22);
            this.btnSaveSimpleModel.Text = "Save";
            this.btnSaveSimpleModel.Click += new System.EventHandler(this.btnSaveSimpleModel_Click);
            // 
            // btnCancelSimpleModel
            // 
            this.btnCancelSimpleModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPCancel;
            this.btnCancelSimpleModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnCancelSimpleModel.Name = "btnCancelSimpleModel";
            this.btnCancelSimpleModel.Size = new System.Drawing.Size(59, 22);
            this.btnCancelSimpleModel.Text = "Cancel";
            this.btnCancelSimpleModel.Click += new System.EventHandler(this.btnCancelSimpleModel_Click);
            // 
            // tcMain
            // 
            this.tcMain.Controls.Add(this.tpSimpleModels);
            this.tcMain.Controls.Add(this.tpComplexModels);
            this.tcMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tcMain.Location = new System.Drawing.Point(0, 0);
            this.tcMain.Name = "tcMain";
            this.tcMain.SelectedIndex = 0;
            this.tcMain.Size = new System.Drawing.Size(1082, 798);
            this.tcMain.TabIndex = 3;
            this.tcMain.SelectedIndexChanged += new System.EventHandler(this.tcMain_SelectedIndexChanged);
            // 
            // ModelOverviewControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tcMain);
            this.Name = "ModelOverviewControl";
            this.Size = new System.Drawing.Size(1082, 798);
            this.pnlComplexModelListing.ResumeLayout(false);
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvComplexModels)).EndInit();
            this.toolStrip3.ResumeLayout(false);
            this.toolStrip3.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.splitContainer2.Panel1.ResumeLayout(false);
            this.splitContainer2.Panel2.ResumeLayout(false);
            this.splitContainer2.Panel2.PerformLayout();
            this.splitContainer2.ResumeLayout(false);
            this.tsComplexModelActions.ResumeLayout(false);
            this.tsComplexModelActions.PerformLayout();
            this.tpComplexModels.ResumeLayout(false);
            this.tpSimpleModels.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.Panel2.PerformLayout();
            this.splitContainer1.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.pnlSimpleModelListing.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSimpleModels)).EndInit();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.tsSimpleModelActions.ResumeLayout(false);
            this.tsSimpleModelActions.PerformLayout();
            this.tcMain.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
