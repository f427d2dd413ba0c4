/*
 * Edits a complex model built from simple child models and the connections between them, and shows
 * the compiled result in a component renderer. Setting SourceModel, or any edit through the
 * toolbars, the name box or a dragged point, changes the ComplexModel and then calls
 * OnSourceModelChanged. That method rebuilds the lists, can validate, and recompiles the model
 * into a VB.NET assembly. The new instance is assigned to CompiledModel, which hooks its
 * Recalculated event and calls Recalculate, and each recalculation refills the renderer's groups,
 * components, points and snap points. Renderer keys are built as the child ID, a space and the
 * element ID, and those strings map renderer selections back to child details.
 */
using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Drawing;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;

using ZALDETIA.TELDATORDesigner.Controls.Forms;
using WeltaRia;
using static WeltaRia.PKLibrary.SharedLibrary;
using WeltaRia.PKLibrary;
using ZALDETIA.TELDATORCore.Elements.Model;
using ZALDETIA.TELDATORCore.Elements.ConnectionPoint;
using ZALDETIA.TELDATORCore.Elements.Component;
using ZALDETIA.TELDATORCore;
using ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl;
using System.Drawing.Drawing2D;

namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    public partial class ComplexModelControl : UserControl
    {
        public ComplexModelControl()
        {
            InitializeComponent();
        }

        #region Events

        /// <summary>
        /// Raised last in OnSourceModelChanged, after the lists are refilled and any recompile has
        /// run.
        /// </summary>
        public event EventHandler SourceModelChanged;
        /// <summary>
        /// Raised after a new compiled instance is assigned and its Recalculate call has finished
        /// or failed.
        /// </summary>
        public event EventHandler CompiledModelUpdated;
        /// <summary>
        /// Raised after the renderer has been refilled from the compiled model.
        /// </summary>
        public event EventHandler CompiledModelRecalculated;
        /// <summary>
        /// Raised only when ReadOnly actually changes value.
        /// </summary>
        public event EventHandler ReadOnlyStateChanged;

        #endregion

        #region Private Members

        private SceneControl oParentSceneControl;
        /// <summary>
        /// Backend IDs of simple models that btnAddModel_Click leaves out of its selection dialog.
        /// The list instance never changes; callers edit its contents through LockedSimpleModelIDs.
        /// </summary>
        private BindingList<int> oLockedSimpleModelIDs = new BindingList<int>();
        private ComplexModel oSourceModel;
        /// <summary>
        /// Instance created from the assembly that RecompileModel builds. It is also cast to
        /// AAdvacnedDrawingParametric so its Recalculated event can be hooked.
        /// </summary>
        private WeltaRia.PKLibrary.AEDMLElement oCompiledModel;
        private bool bReadOnly;
        /// <summary>
        /// Passed to CoreRoutines.CompileModel on every recompile.
        /// </summary>
        private ScriptGenerationParameters m_oScriptGenerationParameters;

        #endregion

        #region Public Members

        /// <summary>
        /// Stores the parameters for every later compile. Setting SourceModel compiles at once, so
        /// this should be called before SourceModel is assigned.
        /// </summary>
        public void Initialize(ScriptGenerationParameters ScriptGenerationParameters)
        {
            m_oScriptGenerationParameters = ScriptGenerationParameters;
        }

        public SceneControl ParentSceneControl
        {
            get { return oParentSceneControl; }
            set
            {
                if (oParentSceneControl != value)
                    oParentSceneControl = value;
            }
        }

        public ComplexModel SourceModel
        {
            get { return oSourceModel; }
            // Any assignment, even of the same instance, rebuilds the view and recompiles without
            // running validation.
            set
            {
                oSourceModel = value;
                OnSourceModelChanged(false);
            }
        }

        public WeltaRia.PKLibrary.AEDMLElement CompiledModel
        {
            get { return oCompiledModel; }
            set
            {
                // The guard stops a repeated assignment of the same instance from subscribing
                // twice and recalculating again.
                if (oCompiledModel != value)
                {
                    // Unhooking the old instance stops its later recalculations from refilling
                    // this control's renderer.
                    if (oCompiledModel != null)
                        ((AAdvacnedDrawingParametric)oCompiledModel).Recalculated -= oCompiledModel_Recalculated;
                    oCompiledModel = value;
                    // The handler is attached before OnCompiledModelUpdated calls Recalculate, so
                    // a Recalculated event raised by that call reaches
                    // oCompiledModel_Recalculated.
                    if (CompiledModel != null)
                        ((AAdvacnedDrawingParametric)oCompiledModel).Recalculated += oCompiledModel_Recalculated;
                    OnCompiledModelUpdated();
                }
            }
        }

        public bool ReadOnly
        {
            get { return bReadOnly; }
            set
            {
                // Setting the current value again raises no event.
                if (bReadOnly != value)
                {
                    bReadOnly = value;
                    OnReadOnlyStateChanged();
                }
            }
        }

        public BindingList<int> LockedSimpleModelIDs
        {
            get { return oLockedSimpleModelIDs; }
        }

        /// <summary>
        /// Compiles SourceModel with the VB code provider, creates the generated class and assigns
        /// it to CompiledModel. On success this triggers a recalculation and a renderer refresh.
        /// Returns false after showing the compiler errors.
        /// </summary>
        private Boolean RecompileModel()
        {
            // GetTempFileName creates an empty .tmp file and returns its path. The extension is
            // changed so the compiler writes a .dll under the same base name.
            String strOutFile = System.IO.Path.GetTempFileName().Replace(".tmp", ".dll");
            CompilerResults oCompileResults = null;

            if (CoreRoutines.CompileModel(SourceModel,
                new Microsoft.VisualBasic.VBCodeProvider(), CoreRoutines.GenerateCompileParameters(strOutFile), m_oScriptGenerationParameters,
                out oCompileResults))
            {
                // The generated class is named after the model ID, so an ID of "Frame" is looked
                // up as "WeltaRia.PKLibrary.ComplexModelFrame". This is why a renamed
                // model has to be recompiled before it can be instantiated again.
                CompiledModel = (WeltaRia.PKLibrary.AEDMLElement)oCompileResults.CompiledAssembly.CreateInstance("WeltaRia.PKLibrary.ComplexModel" + SourceModel.ID);
                return true;
            }
            else
            {
                // Failure path: each compiler error text goes on its own line under a heading.
                // CompiledModel is not touched, so the previous compiled instance stays displayed.
                StringBuilder oErrorString = new StringBuilder();
                oErrorString.AppendLine("An error occurred while compiling model:\r\n\r\n");
                foreach (CompilerError oCompilerError in oCompileResults.Errors)
                {
                    oErrorString.AppendLine(oCompilerError.ErrorText);
                }
                ScrollableMessageBoxForm.Show(this, "Compile Error", oErrorString.ToString());
                return false;
            }
        }

        /// <summary>
        /// Checks run in a fixed order: name format, then at least one child model, then name
        /// uniqueness against the database. A failure in either of the first two stops the checks
        /// there. In the uniqueness stage, each clash shows its own message box. Returns true only
        /// if every check that ran passed.
        /// </summary>
        public Boolean RunValidation()
        {
            Boolean bResult = true;

            // Validate() lets a pending edit in the name box finish its validation events before
            // tbxID.Text is tested.
            this.Validate();
            // Requires a letter first, then only letters and digits. For example, "Frame2" passes,
            // while "2Frame", "My Frame" and an empty name fail.
            Regex regxIsAlphanumeric = new Regex("^[a-zA-Z][0-9a-zA-Z]*$");
            if (!regxIsAlphanumeric.IsMatch(tbxID.Text))
            {
                MessageBox.Show(this, "Model names cannot start with a number, can only contain alphanumeric values, and cannot have spaces.",
                        "Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                bResult = false;
            }

            else if (SourceModel.Models.Count <= 0)
            {
                MessageBox.Show(this, "The complex model needs to have at least one simple model assigned.",
                    "Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                bResult = false;
            }

            else
            {
                // The one connection is passed to both overview loads and is closed at the end of
                // this branch.
                SqlConnection oConnection = new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusDatabaseConnectionString);
                List<ModelOverview> lstSimpleModels = new List<ModelOverview>();

                if (CoreRoutines.LoadSimpleModelOverviewsFromDB(lstSimpleModels, oConnection))
                {
                    foreach (ModelOverview oOverview in lstSimpleModels)
                    {
                        // The comparison ignores case, so "frame" clashes with "Frame". Any simple
                        // model with that name fails the check, and no ID is excluded.
                        if (oOverview.Name.ToUpper() == tbxID.Text.ToUpper())
                        {
                            MessageBox.Show(this, "A model called \"" + oOverview.Name +
                                "\" already exists in the system.  Please change the name of the current model to be unique.",
                                "Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            bResult = false;
                        }
                    }
                }

                // Runs only if no simple model clashed. The complex model whose ID equals
                // SourceModel.BackendID is the model being edited and is skipped, so saving under
                // its own name passes.
                if (bResult && CoreRoutines.LoadComplexModelOverviewsFromDB(lstSimpleModels, oConnection))
                {
                    foreach (ModelOverview oOverview in lstSimpleModels)
                    {
                        if (SourceModel.BackendID != oOverview.ID && oOverview.Name.ToUpper() == tbxID.Text.ToUpper())
                        {
                            MessageBox.Show(this, "A model called \"" + oOverview.Name +
                                "\" already exists in the system.  Please change the name of the current model to be unique.",
                                "Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            bResult = false;
                        }
                    }
                }

                oConnection.Close();
            }

            return bResult;
        }

        #endregion

        #region Event Raisers

        /// <summary>
        /// Copies the name box text into SourceModel.ID only when it differs. Button handlers pass
        /// false because they rebuild the view themselves later; the Validated handler passes true
        /// so a rename alone causes a rebuild.
        /// </summary>
        private void UpdateModelID(Boolean CallChanged)
        {
            if (SourceModel != null && SourceModel.ID != tbxID.Text)
            {
                SourceModel.ID = tbxID.Text;
                if (CallChanged)
                    OnSourceModelChanged(true);
            }
        }

        /// <summary>
        /// Empties every list and renderer collection, then refills them from SourceModel. It then
        /// recompiles when allowed and finally raises SourceModelChanged. With a null SourceModel
        /// the view is left empty, nothing is compiled, and the event is still raised.
        /// </summary>
        protected virtual void OnSourceModelChanged(Boolean CheckValidation)
        {
            // Clearing first drops stale rows and selections from the previous state. Without it,
            // items would be listed twice after every edit.
            tbxID.ResetText();
            oComplexModelDetailList.SourceItems.Clear();
            oModelToModelList.SourceModelConnectionDetails.Clear();
            oComponentRenderer.SourceComponents.Clear();
            oComponentRenderer.SourcePoints.Clear();
            oComponentRenderer.SelectedComponentIDs.Clear();
            oComponentRenderer.SelectedPointKeys.Clear();

            if (SourceModel != null)
            {
                foreach (ComplexModelChildModelDetail oDetail in SourceModel.Models)
                    oComplexModelDetailList.SourceItems.Add(oDetail);
                foreach (ModelToModelDetail oDetail in SourceModel.ModelConnections)
                    oModelToModelList.SourceModelConnectionDetails.Add(oDetail);

                // Button state follows the freshly refilled list's selection, so both buttons are
                // disabled when nothing is selected.
                btnEditModel.Enabled = oComplexModelDetailList.GetSelectedItems().Length > 0;
                btnRemoveModel.Enabled = oComplexModelDetailList.GetSelectedItems().Length > 0;

                tbxID.Text = SourceModel.ID;
                // From the SourceModel setter (false) it compiles without checks. Otherwise a
                // failed validation skips the compile, and the previous CompiledModel stays in
                // place.
                if (!CheckValidation || RunValidation())
                    RecompileModel();
            }

            if (SourceModelChanged != null)
                SourceModelChanged(this, new EventArgs());
        }

        /// <summary>
        /// Runs Recalculate on the new instance. Any exception is shown in a message box instead of
        /// being thrown, and CompiledModelUpdated is raised either way.
        /// </summary>
        protected virtual void OnCompiledModelUpdated()
        {
            if (CompiledModel != null)
            {
                try
                {
                    CompiledModel.Recalculate();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(this, "An error occurred while trying to recalculate the complex model.  This usually occurs when the ID of a model or connection point has changed.\r\n\r\n" + ex.Message, "Recalculate Error");
                }
            }

            if (CompiledModelUpdated != null) 
                CompiledModelUpdated(this, new EventArgs());
        }

        /// <summary>
        /// Rebuilds what the renderer draws from the compiled model. Details in the list's hidden
        /// set have their component and connection-point keys collected, and compiled items with
        /// those keys are left out. Every detail still gets a render group.
        /// </summary>
        protected virtual void OnCompiledModelRecalculated()
        {
            List<String> lstAllExistingComponentIDs = new List<string>();
            List<String> lstAllExistingPointIDs = new List<string>();
            ComplexModelChildModelDetail[] oHiddenDetails = oComplexModelDetailList.GetHiddenModelDetails();
            oComponentRenderer.RenderGroups.Clear();
            foreach (ComplexModelChildModelDetail oDetail in SourceModel.Models)
            {
                // The flag becomes true when the detail appears in the hidden list. Such details
                // have their keys collected into the exclusion lists used below.
                Boolean bIsVisible = false;
                foreach (ComplexModelChildModelDetail oHiddenDetail in oHiddenDetails)
                {
                    if (oDetail.ChildID == oHiddenDetail.ChildID)
                    {
                        bIsVisible = true;
                        break;
                    }
                }
                if (bIsVisible && oDetail.Model != null)
                {
                    foreach (AComponent oComponent in oDetail.Model.Components)
                        lstAllExistingComponentIDs.Add(oDetail.ChildID + " " + oComponent.ID.ToString());
                    foreach (AConnectionPoint oPoint in oDetail.Model.ConnectionPoints)
                        lstAllExistingPointIDs.Add(oDetail.ChildID + " " + oPoint.ID);
                }

                // There is one render group per child detail, in SourceModel.Models order. Each
                // group holds all of that child's keys whether or not it is hidden, so group
                // selection covers the whole child.
                RenderGroup oNewRenderGroup = new RenderGroup();
                if (oDetail.Model != null)
                {
                    foreach (AComponent oComponent in oDetail.Model.Components)
                        oNewRenderGroup.ComponentIDs.Add(oDetail.ChildID + " " + oComponent.ID.ToString());
                    foreach (AConnectionPoint oPoint in oDetail.Model.ConnectionPoints)
                        oNewRenderGroup.PointKeys.Add(oDetail.ChildID + " " + oPoint.ID);
                }
                oComponentRenderer.RenderGroups.Add(oNewRenderGroup);
            }

            oComponentRenderer.SourceComponents.Clear();
            // new Matrix() is the identity transform, so positions stay in the compiled model's
            // own coordinates. This filter matches only compiled IDs that use the same child ID,
            // space, element ID form.
            foreach (WeltaRia.PKLibrary.IComponent oComponent in CompiledModel.GetAllComponents(new Matrix()))
            {
                if (!lstAllExistingComponentIDs.Contains(oComponent.ID))
                    oComponentRenderer.SourceComponents.Add(oComponent);
            }
            oComponentRenderer.SourcePoints.Clear();
            // Anchor points are all added without filtering. Connection points of hidden children
            // are skipped.
            foreach (KeyValuePair<string, PointD> Pair in CompiledModel.GetAllAnchorPoints(new Matrix()))
                oComponentRenderer.SourcePoints.Add(new KeyValuePair<string, PointF>(Pair.Key, Pair.Value.GeneratePointF()));
            foreach (KeyValuePair<string, PointD> Pair in CompiledModel.GetAllConnectionPoints(new Matrix()))
            {
                if (!lstAllExistingPointIDs.Contains(Pair.Key))
                    oComponentRenderer.SourcePoints.Add(new KeyValuePair<string, PointF>(Pair.Key, Pair.Value.GeneratePointF()));
            }
            // Snap targets include every connection point, those of hidden children too.
            oComponentRenderer.SnapPoints.Clear();
            foreach (KeyValuePair<string, PointD> Pair in CompiledModel.GetAllConnectionPoints(new Matrix()))
                oComponentRenderer.SnapPoints.Add(Pair.Value.GeneratePointF());

            if (CompiledModelRecalculated != null) 
                CompiledModelRecalculated(this, new EventArgs());
        }

        protected virtual void OnReadOnlyStateChanged()
        {
            // scMain holds the whole layout, so disabling it locks the name box, both lists, the
            // toolbars and the renderer together.
            scMain.Enabled = !ReadOnly;
            if (ReadOnlyStateChanged != null) 
                ReadOnlyStateChanged(this, new EventArgs());
        }

        #region Private Event Handlers

        private void oCompiledModel_Recalculated(object sender, EventArgs e)
        {
            OnCompiledModelRecalculated();
        }

        /// <summary>
        /// Lists the simple models from the database, minus the locked IDs, in a multi-select
        /// dialog. Each chosen model is loaded in full and added as a new child detail with a
        /// unique child ID. After all of them are added, the view is rebuilt once with validation.
        /// </summary>
        private void btnAddModel_Click(object sender, EventArgs e)
        {
            UpdateModelID(false);
            if (SourceModel != null)
            {
                SelectModelForm oForm = new SelectModelForm();
                oForm.AllowMultiSelect = true;
                List<ModelOverview> lstSimpleModels = new List<ModelOverview>();
                CoreRoutines.LoadSimpleModelOverviewsFromDB(lstSimpleModels, new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusDatabaseConnectionString));
                foreach (ModelOverview oOverview in lstSimpleModels)
                {
                    if (!LockedSimpleModelIDs.Contains(oOverview.ID))
                    {
                        // Dialog entries are lightweight SimpleModel objects carrying only the
                        // backend ID and the name. The full model is loaded after confirmation.
                        SimpleModel oModel = new SimpleModel();
                        oModel.BackendID = oOverview.ID;
                        oModel.ID = oOverview.Name;
                        oForm.SourceItems.Add(oModel);
                    }
                }
                if (oForm.ShowDialog(this) == DialogResult.OK)
                {
                    foreach (AModel oModel in oForm.GetSelectedItems())
                    {
                        SimpleModel oNewModel = new SimpleModel();
                        // A model that fails to load is skipped without a message, and the others
                        // are still added.
                        if (CoreRoutines.LoadSimpleModelFromDB(oNewModel, new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusDatabaseConnectionString), oModel.BackendID))
                        {
                            ComplexModelChildModelDetail oNewDetail = new ComplexModelChildModelDetail();
                            oNewDetail.ParentScene = SourceModel.ParentScene;
                            oNewDetail.ModelBackendID = oNewModel.BackendID;
                            oNewDetail.ModelID = oNewModel.ID;
                            oNewDetail.Model = oNewModel;
                            // For example, model ID "Door" first tries "DoorModel". If that exists
                            // it tries "DoorModel1", then "DoorModel2", and so on, until no
                            // existing child detail has that ID.
                            String strNewChildID = oNewDetail.Model.ID + "Model";
                            Boolean bUnique = false;
                            int i = 1;
                            while (!bUnique)
                            {
                                bUnique = true;
                                foreach (ComplexModelChildModelDetail oDetail in SourceModel.Models)
                                {
                                    if (oDetail.ChildID == strNewChildID)
                                    {
                                        bUnique = false;
                                        break;
                                    }
                                }
                                if (!bUnique)
                                {
                                    strNewChildID = oNewDetail.Model.ID + "Model" + i.ToString();
                                    i++;
                                }
                            }
                            oNewDetail.ChildID = strNewChildID;
                            SourceModel.Models.Add(oNewDetail);
                        }
                    }
                    OnSourceModelChanged(true);
                }
            }
        }

        /// <summary>
        /// Offers every child detail as a choice for both ends and appends the new connection only
        /// when the dialog returns OK.
        /// </summary>
        private void btnAddModelConnection_Click(object sender, EventArgs e)
        {
            UpdateModelID(false);
            EditModelToModelDetailForm oForm = new EditModelToModelDetailForm();
            foreach (ComplexModelChildModelDetail oDetail in SourceModel.Models)
            {
                oForm.ModelAOptions.Add(oDetail);
                oForm.ModelBOptions.Add(oDetail);
            }
            oForm.SourceModelDetail = new ModelToModelDetail();
            if (oForm.ShowDialog(this) == DialogResult.OK)
            {
                SourceModel.ModelConnections.Add(oForm.SourceModelDetail);
                OnSourceModelChanged(true);
            }
        }

        private void btnEditModelConnection_Click(object sender, EventArgs e)
        {
            UpdateModelID(false);
            ModelToModelDetail[] odEditDetails = oModelToModelList.GetSelectedItems();
            if (odEditDetails.Length > 0)
            {
                EditModelToModelDetailForm oForm = new EditModelToModelDetailForm();
                foreach (ComplexModelChildModelDetail oDetail in SourceModel.Models)
                {
                    oForm.ModelAOptions.Add(oDetail);
                    oForm.ModelBOptions.Add(oDetail);
                }
                // The form edits a deep clone, so Cancel leaves the original untouched. On OK the
                // clone replaces the original by reference match in ModelConnections.
                oForm.SourceModelDetail = (ModelToModelDetail)odEditDetails[0].DeepClone();
                if (oForm.ShowDialog(this) == DialogResult.OK)
                {
                    for (int i = 0; i < SourceModel.ModelConnections.Count; i++)
                    {
                        if (SourceModel.ModelConnections[i] == odEditDetails[0])
                            SourceModel.ModelConnections[i] = oForm.SourceModelDetail;
                    }
                    OnSourceModelChanged(true);
                }
            }
        }

        private void tbxID_Validated(object sender, EventArgs e)
        {
            UpdateModelID(true);
        }

        private void btnRemoveModel_Click(object sender, EventArgs e)
        {
            // Confirmation is asked before the selection is read. With nothing selected, a Yes
            // changes nothing and skips the rebuild.
            UpdateModelID(false);
            if (MessageBox.Show(this, "Are you sure you want to remove the selected child model detail?", "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                ComplexModelChildModelDetail[] oDetails = oComplexModelDetailList.GetSelectedItems();
                if (oDetails.Length > 0)
                {
                    foreach (ComplexModelChildModelDetail oDetail in oDetails)
                        SourceModel.Models.Remove(oDetail);
                    OnSourceModelChanged(true);
                }
            }
        }

        private void btnRemoveModelConnection_Click(object sender, EventArgs e)
        {
            UpdateModelID(false);
            if (MessageBox.Show(this, "Are you sure you want to remove the selected model connection detail?", "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                ModelToModelDetail[] oDetails = oModelToModelList.GetSelectedItems();
                // The rebuild runs only when something was actually removed.
                if (oDetails.Length > 0)
                {
                    foreach (ModelToModelDetail oDetail in oDetails)
                        SourceModel.ModelConnections.Remove(oDetail);
                    OnSourceModelChanged(true);
                }
            }
        }

        /// <summary>
        /// Edits a deep clone of the first selected child detail against every simple model in the
        /// database. On OK it adjusts the model connections and swaps the clone into Models at the
        /// original's index. The scene is then told about the child ID change and the view is
        /// rebuilt.
        /// </summary>
        private void btnEditModel_Click(object sender, EventArgs e)
        {
            UpdateModelID(false);
            ComplexModelChildModelDetail[] oEditDetails = oComplexModelDetailList.GetSelectedItems();
            if (oEditDetails.Length > 0)
            {
                EditComplexModelChildModelDetailForm oForm = new EditComplexModelChildModelDetailForm();
                List<SimpleModel> oModels = new List<SimpleModel>();
                CoreRoutines.LoadSimpleModelsFromDB(oModels, new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusDatabaseConnectionString));
                foreach (AModel oModel in oModels)
                    oForm.ModelOptions.Add(oModel);
                oForm.SourceModelDetail = (ComplexModelChildModelDetail)oEditDetails[0].DeepClone();
                if (oForm.ShowDialog(this) == DialogResult.OK)
                {
                    for (int i = 0; i < SourceModel.Models.Count; i++)
                    {
                        if (SourceModel.Models[i] == oEditDetails[0])
                        {
                            //if we're mapping to a new model, then remove anything that reference this entire model
                            if (oEditDetails[0].ModelBackendID != oForm.SourceModelDetail.ModelBackendID)
                            {
                                // If the backend model changed, every connection with either end
                                // on the old backend ID is removed. Matches are collected first
                                // and removed afterwards, because removing items while the foreach
                                // walks the collection would invalidate its enumerator.
                                List<ModelToModelDetail> oRemoveDetails = new List<ModelToModelDetail>();
                                foreach (ModelToModelDetail oDetail in SourceModel.ModelConnections)
                                {
                                    if (oDetail.ModelA.ModelBackendID == SourceModel.Models[i].ModelBackendID ||
                                        oDetail.ModelB.ModelBackendID == SourceModel.Models[i].ModelBackendID)
                                        oRemoveDetails.Add(oDetail);
                                }
                                foreach (ModelToModelDetail oDetail in oRemoveDetails)
                                    SourceModel.ModelConnections.Remove(oDetail);
                            }

                            //fix up the child IDs in the connection detail
                            else if (oEditDetails[0].ChildID != oForm.SourceModelDetail.ChildID)
                            {
                                // If only the child ID changed, each connection end that uses the
                                // old ID is renamed. The A end is checked before the B end.
                                foreach (ModelToModelDetail oDetail in SourceModel.ModelConnections)
                                {
                                    if (oDetail.ModelA.ChildID == oEditDetails[0].ChildID)
                                        oDetail.ModelA.ChildID = oForm.SourceModelDetail.ChildID;
                                    else if (oDetail.ModelB.ChildID == oEditDetails[0].ChildID)
                                        oDetail.ModelB.ChildID = oForm.SourceModelDetail.ChildID;
                                }
                            }

                            // The clone replaces the original at the same index, keeping the list
                            // order.
                            SourceModel.Models[i] = oForm.SourceModelDetail;

                            // Called with the old and new child ID even when they are equal.
                            ElementsValidationHelper.UpdateChildID(SourceModel.ParentScene, SourceModel, oEditDetails[0].ChildID, oForm.SourceModelDetail.ChildID);
                        }
                    }
                    OnSourceModelChanged(true);

                    //Re-select edit details
                    foreach (ComplexModelChildModelDetail oEditDetail in oEditDetails)
                        oComplexModelDetailList.SetSelection(oEditDetail, true);
                }
            }
        }

        /// <summary>
        /// A visibility toggle only changes filtering, so the renderer is refilled without
        /// recompiling.
        /// </summary>
        private void oComplexModelDetailList_DetailVisibleStateChanged(object sender, EventArgs e)
        {
            if (CompiledModel != null)
                OnCompiledModelRecalculated();
        }

        /// <summary>
        /// When the renderer's direct selection is empty, the list selection follows the selected
        /// render group. The list is cleared, and the first child detail owning a component in that
        /// group is selected.
        /// </summary>
        private void oComponentRenderer_SelectionChanged(object sender, EventArgs e)
        {
            if (oComponentRenderer.SelectedComponentIDs.Count == 0 && oComponentRenderer.SelectedPointKeys.Count == 0)
            {
                oComplexModelDetailList.ClearSelection();
                foreach (ComplexModelChildModelDetail oDetail in SourceModel.Models)
                {
                    if (oDetail.Model != null)
                    {
                        foreach (AComponent oComponent in oDetail.Model.Components)
                        {
                            // The return stops at the first match, so at most one detail gets
                            // selected.
                            if (oComponentRenderer.IsComponentInSelectedRenderGroup(oDetail.ChildID + " " + oComponent.ID))
                            {
                                oComplexModelDetailList.SetSelection(oDetail, true);
                                return;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// A connection point was dragged in the renderer. The start is the point whose key equals
        /// e.Name; the end is the compiled connection point found at the drop position. All
        /// connections with the dragged child as B are dropped, a new B-to-A connection is added
        /// when both ends resolve, and the view is rebuilt.
        /// </summary>
        private void oComponentRenderer_PointMoved(object sender, PointMovedEventArgs e)
        {
            if (SourceModel != null)
            {
                ComplexModelChildModelDetail oStartDetail = null;
                AConnectionPoint oStartPoint = null;
                ComplexModelChildModelDetail oEndDetail = null;
                AConnectionPoint oEndPoint = null;

                foreach (ComplexModelChildModelDetail oDetail in SourceModel.Models)
                {
                    if (oDetail.Model == null)
                        continue;
                    foreach (AConnectionPoint oPoint in oDetail.Model.ConnectionPoints)
                    {
                        // Takes the first child detail and point whose key matches the dragged
                        // point's name.
                        if (oDetail.ChildID + " " + oPoint.ID == e.Name)
                        {
                            oStartDetail = oDetail;
                            oStartPoint = oPoint;
                            break;
                        }
                    }
                    if (oStartPoint != null)
                        break;
                }

                // Uses the first compiled connection point whose position equals the drop point
                // according to MathHelpers.PointsAreEqual. The search stops there even if no child
                // key matches it, leaving the end unresolved.
                foreach (KeyValuePair<String, PointD> Pair in CompiledModel.GetAllConnectionPoints(new Matrix()))
                {
                    if (MathHelpers.PointsAreEqual(new PointD(e.Point), Pair.Value))
                    {
                        foreach (ComplexModelChildModelDetail oDetail in SourceModel.Models)
                        {
                            if (oDetail.Model == null)
                                continue;
                            foreach (AConnectionPoint oPoint in oDetail.Model.ConnectionPoints)
                            {
                                if (oDetail.ChildID + " " + oPoint.ID == Pair.Key)
                                {
                                    oEndDetail = oDetail;
                                    oEndPoint = oPoint;
                                    break;
                                }
                            }
                            if (oEndPoint != null)
                                break;
                        }
                        break;
                    }
                }

                if (oStartDetail != null && oStartPoint != null)
                {
                    // This runs whenever the start resolves, even without an end. Dropping on
                    // empty space therefore disconnects the dragged child from every connection
                    // where it is the B side.
                    List<ModelToModelDetail> oRemoveDetails = new List<ModelToModelDetail>();
                    foreach (ModelToModelDetail oDetail in SourceModel.ModelConnections)
                    {
                        if (oDetail.ModelB.ChildID == oStartDetail.ChildID)
                            oRemoveDetails.Add(oDetail);
                    }
                    foreach (ModelToModelDetail oDetail in oRemoveDetails)
                        SourceModel.ModelConnections.Remove(oDetail);
                }

                // The dragged child becomes the B side and the target becomes the A side. After
                // this handler, the dragged child is the B side of at most one connection.
                if (oStartDetail != null && oStartPoint != null && oEndDetail != null && oEndPoint != null)
                {
                    ModelToModelDetail oDetail = new ModelToModelDetail();
                    oDetail.ModelB = oStartDetail;
                    oDetail.ModelBConnectionPoint = oStartPoint;
                    oDetail.ModelA = oEndDetail;
                    oDetail.ModelAConnectionPoint = oEndPoint;
                    SourceModel.ModelConnections.Add(oDetail);
                }

                OnSourceModelChanged(true);

                // Selecting the dragged child again keeps it highlighted after the rebuild cleared
                // the selections.
                if (oStartDetail != null)
                    oComplexModelDetailList.SetSelection(oStartDetail, true);
            }
        }

        /// <summary>
        /// Syncs the renderer to the list selection. Renderer selections are cleared, then the
        /// render group of each selected detail is selected.
        /// </summary>
        private void oComplexModelDetailList_SelectionChanged(object sender, EventArgs e)
        {
            ComplexModelChildModelDetail[] odDetails = oComplexModelDetailList.GetSelectedItems();
            btnEditModel.Enabled = odDetails.Length > 0;
            btnRemoveModel.Enabled = odDetails.Length > 0;

            oComponentRenderer.ClearAllSelections();
            if (odDetails.Length > 0)
            {
                foreach (ComplexModelChildModelDetail oDetail in odDetails)
                {
                    // A child's render group is found through its first component's key. Details
                    // with no model or no components select nothing.
                    if (oDetail.Model != null && oDetail.Model.Components.Count > 0)
                        oComponentRenderer.SelectRenderGroupFromComponent(oDetail.ChildID + " " + oDetail.Model.Components[0].ID);
                }
            }
        }

        #endregion

        #endregion
    }
}
