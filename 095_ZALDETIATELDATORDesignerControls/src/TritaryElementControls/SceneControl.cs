/*
 * Shows a scene's simple and complex model lists in two grids and uses a ModelControl editor on
 * each tab, raising events so a host can react. Assigning SourceScene moves the ListChanged
 * subscriptions to the new scene, rebinds both grids and raises the change and refresh events.
 * Initialize passes the script generation parameters on to both editors. On the simple-model tab,
 * Add and Remove change the scene's Models list, moving to another grid row loads that model into
 * the editor, and Save reports the edited model.
 */
using ZALDETIA.TELDATORCore.Elements.Model;
using ZALDETIA.TELDATORCore.Elements.Scene;
using WeltaRia;

///### System References
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    public partial class SceneControl : UserControl
    {
        #region EVENT Declarations

        public event SourceSceneChangedHandler SourceSceneChanged;
        public event EventHandler SceneRecompiled;
        public event EventHandler SceneRefreshRequested;

        /// <summary>
        /// Each simple-model event carries the affected model; Removed can carry null when no row
        /// was current at the time of the click.
        /// </summary>
        public event EventHandler<SimpleModelActionEventArgs> SimpleModelAdded;
        public event EventHandler<SimpleModelActionEventArgs> SimpleModelRemoved;
        public event EventHandler<SimpleModelActionEventArgs> SimpleModelSaved;
        public event EventHandler<SimpleModelActionEventArgs> SelectedSimpleModelChanged;

        public event EventHandler<ComplexModelActionEventArgs> ComplexModelAdded;
        public event EventHandler<ComplexModelActionEventArgs> ComplexModelRemoved;
        public event EventHandler<ComplexModelActionEventArgs> ComplexModelSaved;
        public event EventHandler<ComplexModelActionEventArgs> SelectedComplexModelChanged;
        #endregion

        #region HANDLER Declarations

        public delegate void SourceSceneChangedHandler(object sender, EventArgs e);

        #endregion

        #region MEMBER Declarations

        /// <summary>
        /// Backing field for SourceScene; it is changed only through that setter, so the list
        /// subscriptions always belong to the scene held here.
        /// </summary>
        private AScene oSourceScene;

        #endregion

        #region Constructor

        public SceneControl()
        {
            InitializeComponent();

            // With auto generation off, a grid shows only the columns added to it explicitly, such
            // as the simple grid's ID column bound to the "ID" property, rather than one column
            // per public property of the bound items.
            dgvSimpleModels.AutoGenerateColumns = false;
            dgvComplexModels.AutoGenerateColumns = false;
        }

        #endregion

        #region INITIALIZE Method

        /// <summary>
        /// Initializes the required members
        /// for compiling code.
        /// </summary>
        /// <param name="ScriptGenerationParameters">
        /// The script generation parameters.
        /// </param>
        public void Initialize(ScriptGenerationParameters ScriptGenerationParameters)
        {
            oComplexModelControl.Initialize(ScriptGenerationParameters);
            oSimpleModelControl.Initialize(ScriptGenerationParameters);
        }

        #endregion

        #region PUBLIC Properties

        public AScene SourceScene
        {
            get { return oSourceScene; }

            set
            {
                // Assigning the scene already held does nothing, so its handlers are not attached
                // twice and no change event is raised.
                if (SourceScene != value)
                {
                    if (oSourceScene != null)
                    {
                        // The old scene is unhooked before the field is replaced, so its list
                        // changes no longer reach this control.
                        oSourceScene.Models.ListChanged -= oSourceScene_ModelsListChanged;
                        oSourceScene.ComplexModels.ListChanged -= oSourceScene_ComplexModelsListChanged;
                    }

                    oSourceScene = value;

                    if (oSourceScene != null)
                    {
                        oSourceScene.Models.ListChanged += oSourceScene_ModelsListChanged;
                        oSourceScene.ComplexModels.ListChanged += oSourceScene_ComplexModelsListChanged;
                    }

                    // Also runs when the new value is null, which clears both grids.
                    OnSourceSceneChanged();
                }
            }
        }

        private System.Reflection.Assembly oCompiledAssembly;
        public System.Reflection.Assembly CompiledAssembly
        { get { return oCompiledAssembly; } }

        #endregion

        #region PUBLIC Methods

        public void RecompileScene()
        {
        }

        public void RefreshScene()
        {
            OnScreneRefreshRequested();
        }

        #endregion

        #region Component Event Handling

        /// <summary>
        /// Returns the item bound to the current row, or null when the grid has no current row, for
        /// example when the list is empty or unbound.
        /// </summary>
        private AModel GetSelectedSimpleModel() => (AModel)this.dgvSimpleModels.CurrentRow?.DataBoundItem;

        #endregion

        #region Virutal EVENT firing

        protected virtual void OnSourceSceneChanged()
        {
            // Hook the Scene Control
            if (this.SourceScene != null)
            {
                // Binding the grids directly to the scene's lists lets rows follow later Add and
                // Remove calls on those lists.
                this.dgvSimpleModels.DataSource = SourceScene.Models;
                this.dgvComplexModels.DataSource = SourceScene.ComplexModels;

                // A refresh is requested only when a scene is present; clearing the scene raises
                // no refresh.
                RefreshScene();
            }
            else
            {
                this.dgvSimpleModels.DataSource = null;
                this.dgvComplexModels.DataSource = null;
            }

            // Raised in both branches and only after the grids have been rebound, so subscribers
            // see the new binding.
            this.SourceSceneChanged?.Invoke(this, new EventArgs());
        }

        protected virtual void OnSceneRecompiled()
        {
            this.SceneRecompiled?.Invoke(this, new EventArgs());
        }

        protected virtual void OnScreneRefreshRequested()
        {
            this.SceneRefreshRequested?.Invoke(this, new EventArgs());
        }

        protected virtual void OnSimpleModelAdded(AModel SourceModel)
        {
            this.SimpleModelAdded?.Invoke(this, new SimpleModelActionEventArgs(SourceModel));
        }

        protected virtual void OnSimpleModelRemoved(AModel SourceModel)
        {
            this.SimpleModelRemoved?.Invoke(this, new SimpleModelActionEventArgs(SourceModel));
        }

        protected virtual void OnSimpleModelSaved(AModel SourceModel)
        {
            this.SimpleModelSaved?.Invoke(this, new SimpleModelActionEventArgs(SourceModel));
        }

        protected virtual void OnSelectedSimpleModelChanged(AModel SourceModel)
        {
            this.SelectedSimpleModelChanged?.Invoke(this, new SimpleModelActionEventArgs(SourceModel));
        }

        protected virtual void OnComplexModelAdded(ComplexModel SourceModel)
        {
            this.ComplexModelAdded?.Invoke(this, new ComplexModelActionEventArgs(SourceModel));
        }

        protected virtual void OnComplexModelRemoved(ComplexModel SourceModel)
        {
            this.ComplexModelRemoved?.Invoke(this, new ComplexModelActionEventArgs(SourceModel));
        }

        protected virtual void OnComplexModelSaved(ComplexModel SourceModel)
        {
            this.ComplexModelSaved?.Invoke(this, new ComplexModelActionEventArgs(SourceModel));
        }

        protected virtual void OnSelectedComplexModelChanged(ComplexModel SourceModel)
        {
            this.SelectedComplexModelChanged?.Invoke(this, new ComplexModelActionEventArgs(SourceModel));
        }

        #endregion

        private void oSourceScene_ModelsListChanged(object sender, ListChangedEventArgs e)
        {
        }

        private void oSourceScene_ComplexModelsListChanged(object sender, ListChangedEventArgs e)
        {
        }

        /// <summary>
        /// Expects SourceScene to be set; the new model is added to the list first, so handlers of
        /// SimpleModelAdded already find it there.
        /// </summary>
        private void btnAddSimpleModel_Click(object sender, EventArgs e)
        {
            var oNewModel = new SimpleModel();
            this.SourceScene.Models.Add(oNewModel);

            OnSimpleModelAdded(oNewModel);
        }

        private void btnRemoveSimpleModel_Click(object sender, EventArgs e)
        {
            var oSelectedModel = (SimpleModel)GetSelectedSimpleModel();

            // With no current row nothing is removed, yet the removed event below still fires with
            // a null model.
            if (oSelectedModel != null)
            { this.SourceScene.Models.Remove(oSelectedModel); }

            OnSimpleModelRemoved(oSelectedModel);
        }

        private void btnSaveSimpleModel_Click(object sender, EventArgs e)
        {
            // Saving reports the model held by the editor rather than the grid's current row, and
            // stores nothing itself; handlers of SimpleModelSaved decide what saving means.
            var oSelectedModel = oSimpleModelControl.SourceModel;

            OnSimpleModelSaved(oSelectedModel);
        }

        private void dgvSimpleModels_CurrentCellChanged(object sender, EventArgs e)
        {
            var oSelectedModel = (SimpleModel)GetSelectedSimpleModel();

            // A newly current row loads its model into the editor and raises the selection event;
            // with no current row the editor is cleared and no selection event is raised.
            if (oSelectedModel != null)
            {
                oSimpleModelControl.SourceModel = oSelectedModel;
                OnSelectedSimpleModelChanged(oSelectedModel);
            }
            else
            {
                oSimpleModelControl.SourceModel = null;
            }
        }
    }
}
