/*
 * Edits a SimpleModel through a Windows Forms user control. The name, inherited type and family
 * fields, and the property, component, anchor point and connection point lists, all write straight
 * into SourceModel. Most edits end in OnSourceModelChanged, which clears every list and the
 * renderer, refills them from SourceModel and, once the control exists, recompiles the model with
 * the VB provider into CompiledModel. Setting CompiledModel hooks its Recalculated event and calls
 * Recalculate; the handler then copies property values, components, points and snap geometry into
 * the renderer. Selections are mirrored between the list box, the point list and the renderer
 * through SelectedComponents and SelectedConnectionPoints, and two guard flags stop that mirroring
 * from re-entering itself.
 */
namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    #region Using Directives

    using System;
    using System.CodeDom.Compiler;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Data.SqlClient;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.IO;
    using System.Reflection;
    using System.Text;
    using System.Text.RegularExpressions;
    using System.Windows.Forms;

    using ZALDETIA.TELDATORCore;
    using ZALDETIA.TELDATORCore.Elements;
    using ZALDETIA.TELDATORCore.Elements.Component;
    using ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent;
    using ZALDETIA.TELDATORCore.Elements.ConnectionPoint;
    using ZALDETIA.TELDATORCore.Elements.Model;
    using ZALDETIA.TELDATORCore.Elements.Point;
    using ZALDETIA.TELDATORCore.Elements.Value;
    using ZALDETIA.TELDATORDesigner;
    using ZALDETIA.TELDATORDesigner.Controls;
    using ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl;
    using ZALDETIA.TELDATORDesigner.Controls.Forms;
    using WeltaRia;
    using WeltaRia.PKLibrary;

    using Microsoft.VisualBasic;

    using AEDMLElement = ZALDETIA.TELDATORCore.AEDMLElement;
    using IComponent = WeltaRia.PKLibrary.IComponent;
    using Property = ZALDETIA.TELDATORCore.Elements.Property;

    #endregion

    /// <summary>
    /// Summary description for <see cref="ModelControl"/>
    /// </summary>
    public partial class ModelControl : UserControl
    {
        #region Delegates

        /// <summary>
        /// All five delegates have the EventHandler signature, so any method that takes an object
        /// and an EventArgs can be attached to the matching event.
        /// </summary>
        public delegate void CompiledModelRecalculatedHandler(object sender, EventArgs e);

        public delegate void CompiledModelUpdatedHandler(object sender, EventArgs e);

        public delegate void SourceModelChangedHandler(object sender, EventArgs e);

        public delegate void SourceModelComponentsChangedHandler(object sender, EventArgs e);

        public delegate void SourceModelPropertiesChangedHandler(object sender, EventArgs e);

        #endregion

        #region Events

        /// <summary>
        /// Handles the changing of the source model
        /// </summary>
        public event SourceModelChangedHandler SourceModelChanged;

        /// <summary>
        /// Raised whenever CompiledModel takes a new value, including null; for a non-null model it
        /// comes after ResetView and Recalculate have been called.
        /// </summary>
        public event CompiledModelUpdatedHandler CompiledModelUpdated;

        /// <summary>
        /// Raised last in OnCompiledModelRecalculated, after the property list and the renderer
        /// have been refilled from the compiled model.
        /// </summary>
        public event CompiledModelRecalculatedHandler CompiledModelRecalculated;

        /// <summary>
        /// Raised after a property is added, edited or removed through the toolbar, just before the
        /// full refresh of OnSourceModelChanged runs.
        /// </summary>
        public event SourceModelPropertiesChangedHandler SourceModelPropertiesChanged;

        /// <summary>
        /// Raised after components are removed or edited through their dialog; adding or reordering
        /// components raises only SourceModelChanged.
        /// </summary>
        public event SourceModelComponentsChangedHandler SourceModelComponentsChanged;

        /// <summary>
        /// Raised when readonly state changes
        /// </summary>
        public event EventHandler ReadOnlyStateChanged;

        /// <summary>
        /// Raised on every call to OnSelectedComponentsChanged, including calls where the guard
        /// flag skipped the push to the list box and renderer.
        /// </summary>
        public event EventHandler SelectedComponentsChanged;

        /// <summary>
        /// Raised on every call to OnSelectedConnectionPointsChanged, whether or not the guard flag
        /// let the push run.
        /// </summary>
        public event EventHandler SelectedConnectionPointsChanged;

        #endregion

        #region Fields

        /// <summary>
        /// Shared component selection: the list box and renderer selections are rebuilt from it,
        /// and it is rebuilt from them. The field is readonly, so SelectedComponents hands out the
        /// same instance for the control's whole lifetime; it is only cleared and refilled.
        /// </summary>
        private readonly BindingList<AComponent> oSelectedComponents = new BindingList<AComponent>();

        /// <summary>
        /// Shared connection point selection, matched to list entries and renderer keys by ID
        /// string rather than by reference.
        /// </summary>
        private readonly BindingList<AConnectionPoint> oSelectedConnectionPoints = new BindingList<AConnectionPoint>();

        private SceneControl oParentSceneControl;

        /// <summary>
        /// The model being edited. Handlers change it in place, and its FamilyModelChanged event
        /// stays hooked for as long as it is assigned.
        /// </summary>
        private SimpleModel oSourceModel;

        /// <summary>
        /// Instance created from the assembly compiled out of oSourceModel. It is cast to
        /// AAdvacnedDrawingParametric wherever components, vertices, start coordinates or the
        /// Recalculated event are needed, so the compiled class has to derive from that type.
        /// </summary>
        private WeltaRia.PKLibrary.AEDMLElement oCompiledModel;

        /// <summary>
        /// Mirrored into scMain.Enabled by OnReadOnlyStateChanged.
        /// </summary>
        private bool bReadOnly;

        /// <summary>
        /// True while OnSelectedComponentsChanged rewrites the list box and renderer selection, so
        /// the selection handlers those writes raise leave SelectedComponents alone.
        /// </summary>
        private bool bComponentSelectionChanging;

        /// <summary>
        /// True while OnSelectedConnectionPointsChanged rewrites the point list and renderer
        /// selection, for the same reason as the component flag.
        /// </summary>
        private bool bConnectionPointSelectionChanging;

        /// <summary>
        /// True only inside RunValidation, so that tbxID_Validated stores the name without starting
        /// a full refresh and recompile.
        /// </summary>
        private bool bRunningValidation;

        #endregion

        #region GlobalSettings 

        /// <summary>
        /// Passed to CoreRoutines.CompileModel on every recompile; it stays null until Initialize
        /// is called.
        /// </summary>
        private ScriptGenerationParameters m_oScriptGenerationParameters = null;

        #endregion

        #region Initialize Module
        /// <summary>
        /// Initialize the compiled script based on the projects / generation parameters
        /// </summary>
        public void Initialize(ScriptGenerationParameters ScriptGenerationParameters)
        {
            // Only stored here; it takes effect at the next recompile, which the next
            // OnSourceModelChanged with a created control starts.
            m_oScriptGenerationParameters = ScriptGenerationParameters;
        }
        #endregion

        #region Constructor
        /// <summary>
        /// Initializes a new instance of the <see cref="ModelControl"/> class.
        /// </summary>
        public ModelControl()
        {

            // Builds and wires the child controls. No model is shown until SourceModel is set.
            this.InitializeComponent();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Holds the containing scene control; the setter writes only on change and raises nothing.
        /// </summary>
        public SceneControl ParentSceneControl
        {
            get { return this.oParentSceneControl; }
            set
            {
                if (this.oParentSceneControl != value)
                {
                    this.oParentSceneControl = value;
                }
            }
        }

        /// <summary>
        /// Switching models moves the FamilyModelChanged subscription to the new model and then
        /// repopulates the whole control. Assigning the instance already held does nothing, so the
        /// handlers that change the model in place call OnSourceModelChanged themselves.
        /// </summary>
        public SimpleModel SourceModel
        {
            get { return this.oSourceModel; }
            set
            {
                if (this.oSourceModel != value)
                {
                    if (this.oSourceModel != null)
                    {
                        // Unhooked before replacing, otherwise the old model would keep toggling
                        // this control's default-family-type panel.
                        this.oSourceModel.FamilyModelChanged -=
                            new EventHandler(this.oSourceModel_FamilyModelChanged);
                    }

                    this.oSourceModel = value;

                    if (this.oSourceModel != null)
                    {
                        this.oSourceModel.FamilyModelChanged +=
                            new EventHandler(this.oSourceModel_FamilyModelChanged);
                    }


                    // Also runs when value is null, which leaves every list empty and still raises
                    // SourceModelChanged.
                    this.OnSourceModelChanged();
                }
            }
        }

        public WeltaRia.PKLibrary.AEDMLElement CompiledModel
        {
            get { return this.oCompiledModel; }
            set
            {
                if (this.oCompiledModel != value)
                {
                    // Detach from the previous instance so its later recalculations no longer
                    // refill this control.
                    if (this.oCompiledModel != null)
                    {
                        ((AAdvacnedDrawingParametric) this.oCompiledModel).Recalculated -=
                            this.oCompiledModel_Recalculated;
                    }

                    this.oCompiledModel = value;

                    if (this.CompiledModel != null)
                    {
                        ((AAdvacnedDrawingParametric) this.oCompiledModel).Recalculated +=
                            this.oCompiledModel_Recalculated;
                    }

                    // Runs for null as well, so CompiledModelUpdated listeners also hear when the
                    // compiled model is cleared.
                    this.OnCompiledModelUpdated();
                }
            }
        }

        /// <summary>
        /// The setter raises ReadOnlyStateChanged on every assignment, even when the value is
        /// unchanged.
        /// </summary>
        public Boolean ReadOnly
        {
            get { return this.bReadOnly; }
            set
            {
                this.bReadOnly = value;
                this.OnReadOnlyStateChanged();
            }
        }

        /// <summary>
        /// Returns the shared list itself, not a copy.
        /// </summary>
        public BindingList<AComponent> SelectedComponents
        {
            get { return this.oSelectedComponents; }
        }

        public BindingList<AConnectionPoint> SelectedConnectionPoints
        {
            get { return this.oSelectedConnectionPoints; }
        }

        /// <summary>
        /// Readable by any caller; only this class and its subclasses can set it.
        /// </summary>
        public Boolean ComponentSelectionChanging
        {
            get { return this.bComponentSelectionChanging; }
            protected set
            {
                if (this.bComponentSelectionChanging != value)
                {
                    this.bComponentSelectionChanging = value;
                }
            }
        }

        public Boolean ConnectionPointSelectionChanging
        {
            get { return this.bConnectionPointSelectionChanging; }
            protected set
            {
                if (this.bConnectionPointSelectionChanging != value)
                {
                    this.bConnectionPointSelectionChanging = value;
                }
            }
        }

        /// <summary>
        /// Set only by RunValidation and read by tbxID_Validated.
        /// </summary>
        protected Boolean RunningValidation
        {
            get { return this.bRunningValidation; }
            set
            {
                if (this.bRunningValidation != value)
                {
                    this.bRunningValidation = value;
                }
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Compiles SourceModel into a temporary assembly and creates the class named
        /// "WeltaRia.PKLibrary." plus the model ID, so the generated class name must
        /// equal SourceModel.ID. On failure it lists every compiler error, returns false and leaves
        /// CompiledModel unchanged.
        /// </summary>
        private Boolean RecompileModel()
        {
            // GetTempFileName creates an empty .tmp file and returns its path; swapping the
            // extension gives the DLL output path, so ...\tmpA1B2.tmp becomes ...\tmpA1B2.dll.
            // Each call gets a fresh name, so every recompile writes its own assembly.
            var sOutputAssemblyFileName = Path.GetTempFileName().Replace(".tmp", ".dll");
            CompilerResults oCRs = null;

            // A true result means success. The failure branch below reads oCRs.Errors, so
            // CompileModel has to fill oCRs on failure as well.
            if (CoreRoutines.CompileModel(this.SourceModel,
                                          new VBCodeProvider(),
                                          CoreRoutines.GenerateCompileParameters(sOutputAssemblyFileName),
                                          this.m_oScriptGenerationParameters,
                                          out oCRs))
            {
                // Assigning through the property swaps the Recalculated subscription and starts a
                // recalculation. Assembly.CreateInstance returns null when no type has that name,
                // and CompiledModel then becomes null.
                this.CompiledModel =
                    (WeltaRia.PKLibrary.AEDMLElement)
                    oCRs.CompiledAssembly.CreateInstance("WeltaRia.PKLibrary." + this.SourceModel.ID);
                return true;
            }

            var s = new StringBuilder();
            s.AppendLine("An error occured while compiling model:\r\n\r\n");

            // Each compiler error text goes on its own line under the heading.
            foreach (CompilerError oCE in oCRs.Errors)
            {
                s.AppendLine(oCE.ErrorText);
            }

            ScrollableMessageBoxForm.Show(this, "Compile Error", s.ToString());
            return false;
        }

        /// <summary>
        /// Returns true only when tbxID holds a valid identifier and no stored simple or complex
        /// model other than this one has the same name, ignoring case. Each failure shows its own
        /// message box.
        /// </summary>
        public Boolean RunValidation()
        {
            Boolean bValid = true;
            this.RunningValidation = true;
            // Validate raises the validation events of the control losing focus. When that control
            // is tbxID, its Validated handler copies the text into SourceModel.ID without a
            // refresh, because RunningValidation is already set.
            this.Validate();

            // One ASCII letter followed by any number of ASCII letters or digits: "Frame2" passes,
            // while "2Frame", "My Frame", "Frame_2" and the empty string fail.
            var oIDRegEx = new Regex("^[a-zA-Z][0-9a-zA-Z]*$");

            if (!oIDRegEx.IsMatch(this.tbxID.Text))
            {
                MessageBox.Show(this,
                                "Model names cannot start with a number, can only contain alphanumeric values, and cannot have spaces.",
                                "Validation Error",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error);
                bValid = false;
            }
            else
            {
                // The connection string comes from the core settings; the same connection is
                // handed to both overview loaders and closed at the end.
                var oDBConnection = new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusDatabaseConnectionString);
                // The same list object is passed to both loaders.
                var oTestOverviews = new List<ModelOverview>();

                if (CoreRoutines.LoadSimpleModelOverviewsFromDB(oTestOverviews, oDBConnection))
                {
                    foreach (ModelOverview oTestMO in oTestOverviews)
                    {
                        // Skipping the record whose ID equals this model's BackendID lets an
                        // existing model keep its own name. Names are compared after ToUpper, so
                        // "Frame" and "FRAME" clash. The loop does not stop at the first clash, so
                        // each matching record shows its own message.
                        if (oTestMO.ID != this.SourceModel.BackendID &&
                            oTestMO.Name.ToUpper() == this.tbxID.Text.ToUpper())
                        {
                            MessageBox.Show(this,
                                            "A model called \"" + oTestMO.Name +
                                            "\" already exists in the system.  Please change the name of the current model to be unique.",
                                            "Validation Error",
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Error);
                            bValid = false;
                        }
                    }
                }

                // Complex models are checked only when the simple-model check found no clash and
                // their overviews load. A failed load of either list finds no clash and leaves
                // bValid unchanged.
                if (bValid && CoreRoutines.LoadComplexModelOverviewsFromDB(oTestOverviews, oDBConnection))
                {
                    foreach (ModelOverview oTestMO in oTestOverviews)
                    {
                        if (oTestMO.ID != this.SourceModel.BackendID &&
                            oTestMO.Name.ToUpper() == this.tbxID.Text.ToUpper())
                        {
                            MessageBox.Show(this,
                                            "A model called \"" + oTestMO.Name +
                                            "\" already exists in the system.  Please change the name of the current model to be unique.",
                                            "Validation Error",
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Error);
                            bValid = false;
                        }
                    }
                }

                oDBConnection.Close();
            }

            // Reset before returning, so later validations of tbxID trigger the full refresh
            // again.
            this.RunningValidation = false;
            return bValid;
        }


        /// <summary>
        /// Copies tbxID into SourceModel.ID only when the text differs; CallChanged decides whether
        /// the full refresh and recompile follow. Most handlers call it with false first: the
        /// refresh they end with resets tbxID from SourceModel.ID, so a name typed but not yet
        /// validated would otherwise be lost.
        /// </summary>
        private void UpdateModelID(Boolean CallChanged)
        {
            if (this.SourceModel != null && this.SourceModel.ID != this.tbxID.Text)
            {
                this.SourceModel.ID = this.tbxID.Text;

                if (CallChanged)
                {
                    this.OnSourceModelChanged();
                }
            }
        }

        #region Event Control Methods / Dispatchers

        /// <summary>
        /// Rebuilds every view from SourceModel. Everything is cleared first; then, if a model is
        /// set, the lists and fields are refilled and the model is recompiled. Selections are
        /// dropped on every call, so after a refresh nothing is selected.
        /// </summary>
        protected virtual void OnSourceModelChanged()
        {
            // The clearing runs even for a null model, which leaves the control empty.
            this.tbxID.ResetText();
            this.tbxInheritedType.ResetText();
            this.cbxFamilyModel.ResetText();
            this.tbxDefaultFamilyType.ResetText();
            this.oPropertyList.SourceProperties.Clear();
            this.lbComponents.Items.Clear();
            this.oAnchorPointList.SourcePoints.Clear();
            this.oConnectionPointList.SourcePoints.Clear();
            // Clearing the shared selection lists directly does not go through
            // OnSelectedComponentsChanged or OnSelectedConnectionPointsChanged, so their selection
            // events are not raised here.
            this.SelectedComponents.Clear();
            this.SelectedConnectionPoints.Clear();
            this.oComponentRenderer.SourceComponents.Clear();
            this.oComponentRenderer.SourcePoints.Clear();
            this.oComponentRenderer.SelectedComponentIDs.Clear();
            this.oComponentRenderer.SelectedPointKeys.Clear();

            if (this.SourceModel != null)
            {
                // Each model BindingList is copied to an array before it is handed to its list
                // control.
                this.oPropertyList.AddItems(
                    CoreRoutines.ConvertBindingListToArray<Property.AProperty>(this.SourceModel.Properties));
                this.lbComponents.Items.AddRange(
                    CoreRoutines.ConvertBindingListToArray<AComponent>(this.SourceModel.Components));
                this.oAnchorPointList.AddItems(
                    CoreRoutines.ConvertBindingListToArray<AnchorConnectionPoint>(this.SourceModel.AnchorPoints));
                this.oConnectionPointList.AddItems(
                    CoreRoutines.ConvertBindingListToArray<AConnectionPoint>(this.SourceModel.ConnectionPoints));

                // The selection was just cleared, so both buttons end up disabled here.
                this.btnEditConnectionPoint.Enabled = this.SelectedConnectionPoints.Count > 0;
                this.btnRemoveConnectionPoint.Enabled = this.SelectedConnectionPoints.Count > 0;

                this.tbxID.Text = this.SourceModel.ID;
                this.tbxInheritedType.Text = this.SourceModel.InheritedType;
                // Setting Checked to a different value raises CheckedChanged. Its handler writes
                // that same value into SourceModel and calls this method once more; the nested
                // call finds Checked already equal, so it goes no deeper.
                this.cbxFamilyModel.Checked = this.SourceModel.FamilyModel;
                this.tbxDefaultFamilyType.Text = this.SourceModel.DefaultFamilyType;
                // The default-family-type panel shows only for family models;
                // oSourceModel_FamilyModelChanged keeps it in step afterwards.
                this.pnlDefaultFamilyType.Visible = this.SourceModel.FamilyModel;

                // Created stays false until the window handle exists. A model assigned before the
                // control is shown fills the lists but compiles nothing, and CompiledModel keeps
                // its earlier value.
                if (this.Created)
                {
                    // The result is ignored: on failure the error box has been shown, and any
                    // previous CompiledModel still drives the renderer.
                    this.RecompileModel();
                }
            }

            // Raised after the refresh and any recompile, and also when SourceModel is null.
            if (this.SourceModelChanged != null)
            {
                this.SourceModelChanged(this, new EventArgs());
            }
        }

        protected virtual void OnCompiledModelUpdated()
        {
            if (this.CompiledModel != null)
            {
                // The view is reset before Recalculate, so the refill reached through the
                // Recalculated subscription lands in a reset view.
                this.oComponentRenderer.ResetView();
                this.CompiledModel.Recalculate();
            }

            if (this.CompiledModelUpdated != null)
            {
                this.CompiledModelUpdated(this, new EventArgs());
            }
        }

        /// <summary>
        /// Copies the compiled model's current state into the UI. Each source property's
        /// recalculated value goes into the property list; components, anchor and connection
        /// points, vertices, midpoints and component outlines go into the renderer. Each query gets
        /// a new identity Matrix.
        /// </summary>
        protected virtual void OnCompiledModelRecalculated()
        {
            // Iterates SourceModel, so a model must be assigned whenever a recalculation fires.
            foreach (Property.AProperty oProp in this.SourceModel.Properties)
            {
                String sRecalculatedValue = this.CompiledModel.GetPropertyValue(oProp.ID);
                this.oPropertyList.SetPropertyValue(oProp, sRecalculatedValue);
            }

            this.oComponentRenderer.SourceComponents.Clear();

            // Renderer components come from the compiled model, and their IDs are what the
            // selection code compares with component UniqueID strings.
            foreach (IComponent oComp in this.CompiledModel.GetAllComponents(new Matrix()))
            {
                this.oComponentRenderer.SourceComponents.Add(oComp);
            }

            this.oComponentRenderer.SourcePoints.Clear();

            // Anchor and connection points go into one SourcePoints list keyed by name; renderer
            // point selection and OnSelectedConnectionPointsChanged work on those keys.
            foreach (var oKVP in this.CompiledModel.GetAllAnchorPoints(new Matrix()))
            {
                this.oComponentRenderer.SourcePoints.Add(
                    new KeyValuePair<String, PointF>(oKVP.Key, oKVP.Value.GeneratePointF()));
            }

            foreach (var oKVP in this.CompiledModel.GetAllConnectionPoints(new Matrix()))
            {
                this.oComponentRenderer.SourcePoints.Add(
                    new KeyValuePair<String, PointF>(oKVP.Key, oKVP.Value.GeneratePointF()));
            }

            // Snap points are every vertex plus the midpoint of each component in Components; snap
            // lines are those same components.
            this.oComponentRenderer.SnapPoints.Clear();

            foreach (PointD oVertex in ((AAdvacnedDrawingParametric) this.CompiledModel).GetAllVerticies())
            {
                this.oComponentRenderer.SnapPoints.Add(oVertex.GeneratePointF());
            }

            foreach (IComponent oComp in ((AAdvacnedDrawingParametric) this.CompiledModel).Components)
            {
                this.oComponentRenderer.SnapPoints.Add(oComp.MidPoint.GeneratePointF());
            }

            this.oComponentRenderer.SnapLines.Clear();

            foreach (IComponent oComp in ((AAdvacnedDrawingParametric) this.CompiledModel).Components)
            {
                this.oComponentRenderer.SnapLines.Add(oComp);
            }

            if (this.CompiledModelRecalculated != null)
            {
                this.CompiledModelRecalculated(this, new EventArgs());
            }
        }

        protected virtual void OnSourceModelPropertiesChanged()
        {
            if (this.SourceModelPropertiesChanged != null)
            {
                this.SourceModelPropertiesChanged(this, new EventArgs());
            }
        }

        protected virtual void OnSourceModelComponentsChanged()
        {
            if (this.SourceModelComponentsChanged != null)
            {
                this.SourceModelComponentsChanged(this, new EventArgs());
            }
        }

        protected virtual void OnReadOnlyStateChanged()
        {
            // Disabling scMain disables every child control inside it, so the whole editor stops
            // responding while read only.
            this.scMain.Enabled = !this.ReadOnly;

            if (this.ReadOnlyStateChanged != null)
            {
                this.ReadOnlyStateChanged(this, new EventArgs());
            }
        }

        /// <summary>
        /// Pushes SelectedComponents out to the list box and the renderer. The flag is needed
        /// because writing lbComponents.SelectedItems raises SelectedValueChanged. That handler
        /// would otherwise clear and refill SelectedComponents while the loop below enumerates it.
        /// </summary>
        protected virtual void OnSelectedComponentsChanged()
        {
            if (!this.ComponentSelectionChanging)
            {
                this.ComponentSelectionChanging = true;
                // Cleared once before the loop, so every entry of SelectedComponents stays
                // highlighted. The same holds for the renderer.
                this.lbComponents.SelectedItems.Clear();
                this.oComponentRenderer.SelectedComponentIDs.Clear();

                foreach (AComponent oSelComp in this.SelectedComponents)
                {
                    foreach (AComponent oComp in this.lbComponents.Items)
                    {
                        // Components are matched by UniqueID string, not by reference, and only
                        // the first list box match is selected.
                        var oSrcGUID = oSelComp.UniqueID;
                        if (oSrcGUID.ToString() == oComp.UniqueID.ToString())
                        {
                            this.lbComponents.SelectedItems.Add(oComp);
                            break;
                        }
                    }

                    foreach (IComponent oComp in this.oComponentRenderer.SourceComponents)
                    {
                        // Each renderer component whose string ID equals the UniqueID is marked,
                        // not just the first.
                        if (oSelComp.UniqueID.ToString() == (string)oComp.ID)
                        {
                            this.oComponentRenderer.SelectedComponentIDs.Add(oComp.ID);
                        }
                    }
                }

                this.ComponentSelectionChanging = false;
            }

            // Raised whether or not the push ran.
            if (this.SelectedComponentsChanged != null)
            {
                this.SelectedComponentsChanged(this, new EventArgs());
            }
        }

        /// <summary>
        /// Same pattern for connection points, matched by ID in both the point list and the
        /// renderer keys. It also enables Edit and Remove only while at least one point is
        /// selected.
        /// </summary>
        protected virtual void OnSelectedConnectionPointsChanged()
        {
            if (!this.ConnectionPointSelectionChanging)
            {
                this.ConnectionPointSelectionChanging = true;
                this.btnEditConnectionPoint.Enabled = this.SelectedConnectionPoints.Count > 0;
                this.btnRemoveConnectionPoint.Enabled = this.SelectedConnectionPoints.Count > 0;
                this.oConnectionPointList.ClearSelection();
                this.oComponentRenderer.SelectedPointKeys.Clear();

                foreach (AConnectionPoint oSelPoint in this.SelectedConnectionPoints)
                {
                    foreach (AConnectionPoint oPoint in this.oConnectionPointList.SourcePoints)
                    {
                        if (oSelPoint.ID == oPoint.ID)
                        {
                            this.oConnectionPointList.SetSelection(oPoint, true);
                        }
                    }

                    // Renderer keys include anchor points, so an anchor sharing a selected
                    // connection point's ID is highlighted too.
                    foreach (KeyValuePair<String, PointF> oPoint in this.oComponentRenderer.SourcePoints)
                    {
                        if (oSelPoint.ID == oPoint.Key)
                        {
                            this.oComponentRenderer.SelectedPointKeys.Add(oPoint.Key);
                        }
                    }
                }

                this.ConnectionPointSelectionChanging = false;
            }

            if (this.SelectedConnectionPointsChanged != null)
            {
                this.SelectedConnectionPointsChanged(this, new EventArgs());
            }
        }

        #endregion

        #region Event Handling

        /// <summary>
        /// Sets the value on the compiled instance only; SourceModel is not written. Recalculate
        /// then lets the renderer show the new geometry. With nothing compiled the edit is ignored.
        /// </summary>
        private void oPropertyList_PropertyValueChanged(object sender, PropertyValueChangedEventArgs e)
        {
            if (this.CompiledModel != null)
            {
                this.CompiledModel.SetPropertyValue(e.SourceProperty.ID, e.NewValue);
                this.CompiledModel.Recalculate();
            }
        }

        /// <summary>
        /// Subscribed in the CompiledModel setter; it routes each recalculation of the current
        /// instance into the UI refill.
        /// </summary>
        private void oCompiledModel_Recalculated(object sender, EventArgs e)
        {
            this.OnCompiledModelRecalculated();
        }

        /// <summary>
        /// Opens the detail editor on a new Double property with a static default of 0. On OK,
        /// every value the dialog holds is appended to SourceModel.Properties.
        /// </summary>
        private void btnAddProperty_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);

            var oNewProp = new Property.StandardProperty("NewProperty",
                                                         "Double",
                                                         "dNewProperty",
                                                         new StaticValue("0", "Double"));
            var oPropLEF = new AdvancedGraphicalEditPropertyDetailsForm();
            // Key and value are the same new object here; the edit handlers instead pair each
            // original with a DeepClone.
            oPropLEF.SourceProperties.Add(new KeyValuePair<AEDMLElement, AEDMLElement>(oNewProp, oNewProp));

            if (oPropLEF.ShowDialog(this) == DialogResult.OK)
            {
                foreach (KeyValuePair<AEDMLElement, AEDMLElement> kvp in oPropLEF.SourceProperties)
                {
                    this.SourceModel.Properties.Add((Property.AProperty) kvp.Value);
                }

                this.OnSourceModelPropertiesChanged();
                this.OnSourceModelChanged();
            }
        }

        /// <summary>
        /// Each selected property is paired with a DeepClone. Only on OK does the loop below put
        /// the clone into SourceModel.Properties in place of the original; Cancel writes nothing
        /// back.
        /// </summary>
        private void btnEditProperty_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);

            var aoSelProps = this.oPropertyList.GetSelectedProperties();

            if (aoSelProps.Length > 0)
            {
                var oPropLEF = new AdvancedGraphicalEditPropertyDetailsForm();

                foreach (Property.AProperty oProp in aoSelProps)
                {
                    oPropLEF.SourceProperties.Add(
                        new KeyValuePair<AEDMLElement, AEDMLElement>(oProp, (AEDMLElement) oProp.DeepClone()));
                }

                if (oPropLEF.ShowDialog(this) == DialogResult.OK)
                {
                    foreach (KeyValuePair<AEDMLElement, AEDMLElement> kvp in oPropLEF.SourceProperties)
                    {
                        for (int iSX = 0; iSX < this.SourceModel.Properties.Count; iSX++)
                        {
                            // Reference equality with the original finds its slot, and the clone
                            // is stored at the same index, so property order is kept.
                            if (this.SourceModel.Properties[iSX] == kvp.Key)
                            {
                                this.SourceModel.Properties[iSX] = (Property.AProperty) kvp.Value;
                            }
                        }
                    }

                    this.OnSourceModelPropertiesChanged();
                    this.OnSourceModelChanged();
                }
            }
        }

        /// <summary>
        /// Asks for confirmation, then removes every property selected in oPropertyList and
        /// refreshes.
        /// </summary>
        private void btnRemoveProperty_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);

            if (
                MessageBox.Show(this,
                                "Are you sure you want to remove the selected property?",
                                "Confirm",
                                MessageBoxButtons.YesNo,
                                MessageBoxIcon.Question) == DialogResult.Yes)
            {
                var aoSelected = this.oPropertyList.GetSelectedProperties();

                foreach (Property.AProperty oSel in aoSelected)
                {
                    this.SourceModel.Properties.Remove(oSel);
                }

                this.OnSourceModelPropertiesChanged();
                this.OnSourceModelChanged();
            }
        }

        /// <summary>
        /// Asks for confirmation, then removes the list box selection from SourceModel.Components
        /// by reference before refreshing.
        /// </summary>
        private void btnRemoveComponent_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);

            if (
                MessageBox.Show(this,
                                "Are you sure you want to remove the selected component?",
                                "Confirm",
                                MessageBoxButtons.YesNo,
                                MessageBoxIcon.Question) == DialogResult.Yes)
            {
                foreach (AComponent oSel in this.lbComponents.SelectedItems)
                {
                    this.SourceModel.Components.Remove(oSel);
                }

                this.OnSourceModelComponentsChanged();
                this.OnSourceModelChanged();
            }
        }

        /// <summary>
        /// Rebuilds both shared selections from the renderer and pushes each one back out.
        /// Components match when the renderer ID equals the UniqueID string; connection points
        /// match when the point key equals the ID. Each half is skipped while its own guard flag is
        /// set.
        /// </summary>
        private void oComponentRenderer_SelectionChanged(object sender, EventArgs e)
        {
            if (!this.ComponentSelectionChanging)
            {
                this.SelectedComponents.Clear();

                foreach (IComponent oSelComp in this.oComponentRenderer.GetSelectedComponents())
                {
                    foreach (AComponent oComp in this.SourceModel.Components)
                    {
                        if (oSelComp.ID == oComp.UniqueID.ToString())
                        {
                            this.SelectedComponents.Add(oComp);
                        }
                    }
                }

                this.OnSelectedComponentsChanged();
            }

            if (!this.ConnectionPointSelectionChanging)
            {
                this.SelectedConnectionPoints.Clear();

                // Selected anchor points have no match in ConnectionPoints and are dropped.
                foreach (KeyValuePair<String, PointF> oSelPoint in this.oComponentRenderer.GetSelectedPoints())
                {
                    foreach (AConnectionPoint oPoint in this.SourceModel.ConnectionPoints)
                    {
                        if (oSelPoint.Key == oPoint.ID)
                        {
                            this.SelectedConnectionPoints.Add(oPoint);
                        }
                    }
                }

                this.OnSelectedConnectionPointsChanged();
            }
        }

        /// <summary>
        /// During RunValidation the name is stored quietly. Otherwise a changed name triggers the
        /// full refresh and recompile, because the compiled class is looked up by that name.
        /// </summary>
        private void tbxID_Validated(object sender, EventArgs e)
        {
            if (this.RunningValidation)
            {
                this.UpdateModelID(false);
            }
            else
            {
                this.UpdateModelID(true);
            }
        }

        /// <summary>
        /// Only a real change is written back and refreshed; the refresh then reloads the text box
        /// from SourceModel.
        /// </summary>
        private void tbxInheritedType_Validated(object sender, EventArgs e)
        {
            if (this.SourceModel != null && this.SourceModel.InheritedType != this.tbxInheritedType.Text)
            {
                this.SourceModel.InheritedType = this.tbxInheritedType.Text;
                this.OnSourceModelChanged();
            }
        }

        private void oComponentRenderer_DrawRegionClicked(object sender, DrawRegionLocationEventArgs e) {}

        /// <summary>
        /// Hands the compiled model's components to an add dialog for display. With nothing
        /// compiled the dialog gets none.
        /// </summary>
        private void AddCompiledComponents(BindingList<IComponent> oRenderComponents)
        {
            if (this.CompiledModel != null)
            {
                foreach (IComponent oComp in ((AAdvacnedDrawingParametric) this.CompiledModel).Components)
                {
                    oRenderComponents.Add(oComp);
                }
            }
        }

        /// <summary>
        /// The compiled model's components, if there is one, are handed to the dialog for display.
        /// The component is added only on OK with a non-null result.
        /// </summary>
        private void btnAddSPEPLine_Click(object sender, EventArgs e)
        {
            // Stores any unvalidated name first, because the refresh after the add resets tbxID
            // from SourceModel.ID.
            this.UpdateModelID(false);
            var oACF = new AddComponentForm();
            oACF.NewComponentType = AddComponentControl.NewComponentTypes.StartPointEndPointLine;

            this.AddCompiledComponents(oACF.RenderComponents);

            if (oACF.ShowDialog(this) == DialogResult.OK && oACF.NewComponent != null)
            {
                this.SourceModel.Components.Add(oACF.NewComponent);
                this.OnSourceModelChanged();
            }
        }

        /// <summary>
        /// Same dialog flow as the start/end point line, with the start point, length and angle
        /// form type.
        /// </summary>
        private void btnAddSPALLine_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);
            var oACF = new AddComponentForm();
            oACF.NewComponentType = AddComponentControl.NewComponentTypes.StartPointLengthAngleLine;

            this.AddCompiledComponents(oACF.RenderComponents);

            if (oACF.ShowDialog(this) == DialogResult.OK && oACF.NewComponent != null)
            {
                this.SourceModel.Components.Add(oACF.NewComponent);
                this.OnSourceModelChanged();
            }
        }

        /// <summary>
        /// Refused with an error while SourceModel has no components; otherwise the same dialog
        /// flow is used with the last-point line type.
        /// </summary>
        private void btnAddLPALLine_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);

            if (this.SourceModel.Components.Count > 0)
            {
                var oACF = new AddComponentForm();
                oACF.NewComponentType = AddComponentControl.NewComponentTypes.LastPointLengthAngleLine;

                this.AddCompiledComponents(oACF.RenderComponents);

                if (oACF.ShowDialog(this) == DialogResult.OK && oACF.NewComponent != null)
                {
                    this.SourceModel.Components.Add(oACF.NewComponent);
                    this.OnSourceModelChanged();
                }
            }
            else
            {
                MessageBox.Show(this,
                                "You cannot add this type of component until one or more standard components have been added.",
                                "Component Error",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Clone-and-swap edit, as for properties, applied to SourceModel.AnchorPoints. The cast
        /// requires every selected point to be an AnchorConnectionPoint.
        /// </summary>
        private void btnEditAnchorPoint_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);

            var aoSelPoints = this.oAnchorPointList.GetSelectedPoints();

            if (aoSelPoints.Length > 0)
            {
                var oAPLEF = new AdvancedGraphicalEditPropertyDetailsForm();

                foreach (AConnectionPoint oPoint in aoSelPoints)
                {
                    AnchorConnectionPoint oAP = (AnchorConnectionPoint) oPoint;
                    oAPLEF.SourceProperties.Add(
                        new KeyValuePair<AEDMLElement, AEDMLElement>(oAP, (AEDMLElement) oAP.DeepClone()));
                }

                if (oAPLEF.ShowDialog(this) == DialogResult.OK)
                {
                    foreach (KeyValuePair<AEDMLElement, AEDMLElement> kvp in oAPLEF.SourceProperties)
                    {
                        for (int iSX = 0; iSX < this.SourceModel.AnchorPoints.Count; iSX++)
                        {
                            if (this.SourceModel.AnchorPoints[iSX] == kvp.Key)
                            {
                                this.SourceModel.AnchorPoints[iSX] = (AnchorConnectionPoint) kvp.Value;
                            }
                        }
                    }

                    this.OnSourceModelChanged();
                }
            }
        }

        /// <summary>
        /// The compiled model's components, if there is one, are shown in the dialog preview. The
        /// dialog's result must be an AnchorConnectionPoint.
        /// </summary>
        private void btnAddAnchorPoint_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);
            var oACPF = new AddConnectionPointForm();
            oACPF.NewConnectionPointType = AddConnectionPointControl.NewConnectionPointTypes.AnchorConnectionPoint;

            this.AddCompiledComponents(oACPF.RenderComponents);

            if (oACPF.ShowDialog(this) == DialogResult.OK && oACPF.NewConnectionPoint != null)
            {
                this.SourceModel.AnchorPoints.Add((AnchorConnectionPoint) oACPF.NewConnectionPoint);
                this.OnSourceModelChanged();
            }
        }

        /// <summary>
        /// Removes without confirmation, unlike the other remove buttons, and refreshes even when
        /// nothing was selected.
        /// </summary>
        private void btnRemoveAnchorPoint_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);

            var aoSelPoints = this.oAnchorPointList.GetSelectedPoints();

            foreach (AConnectionPoint oPoint in aoSelPoints)
            {
                AnchorConnectionPoint oAP = (AnchorConnectionPoint) oPoint;
                this.SourceModel.AnchorPoints.Remove(oAP);
            }

            this.OnSourceModelChanged();
        }

        /// <summary>
        /// Adds a generic point at the compiled model's start coordinates, or at 0,0 when nothing
        /// is compiled, under the first free name. Both coordinates are stored as Single static
        /// values.
        /// </summary>
        private void btnAddConnectionPoint_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);
            this.UpdateModelID(false);

            AConnectionPoint oCP = new GenericConnectionPoint();

            if (this.CompiledModel != null)
            {
                oCP.Point.X = new StaticValue(((AAdvacnedDrawingParametric) this.CompiledModel).StartX.ToString(),
                                              "Single");
                oCP.Point.Y = new StaticValue(((AAdvacnedDrawingParametric) this.CompiledModel).StartY.ToString(),
                                              "Single");
            }
            else
            {
                oCP.Point.X = new StaticValue("0", "Single");
                oCP.Point.Y = new StaticValue("0", "Single");
            }

            // Tries NewPoint, then NewPoint1, NewPoint2 and so on, comparing case-sensitively.
            // With NewPoint and NewPoint1 taken, the loop rejects both and settles on NewPoint2.
            String sID = "NewPoint";
            Boolean bIDOK = false;
            Int32 iCounter = 1;

            while (!bIDOK)
            {
                bIDOK = true;

                foreach (AConnectionPoint oPoint in this.SourceModel.ConnectionPoints)
                {
                    if (oPoint.ID == sID)
                    {
                        bIDOK = false;
                        break;
                    }
                }

                if (!bIDOK)
                {
                    sID = "NewPoint" + iCounter.ToString();
                    iCounter++;
                }
            }

            oCP.ID = sID;
            this.SourceModel.ConnectionPoints.Add(oCP);
            this.OnSourceModelChanged();
        }

        /// <summary>
        /// Clone-and-swap edit for the selected connection points.
        /// </summary>
        private void btnEditConnectionPoint_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);

            var aoSelPoints = this.oConnectionPointList.GetSelectedPoints();

            if (aoSelPoints.Length > 0)
            {
                var oLEF = new AdvancedGraphicalEditPropertyDetailsForm();

                foreach (AConnectionPoint oPoint in aoSelPoints)
                {
                    oLEF.SourceProperties.Add(
                        new KeyValuePair<AEDMLElement, AEDMLElement>(oPoint, (AEDMLElement) oPoint.DeepClone()));
                }

                if (oLEF.ShowDialog(this) == DialogResult.OK)
                {
                    foreach (KeyValuePair<AEDMLElement, AEDMLElement> kvp in oLEF.SourceProperties)
                    {
                        for (int iSX = 0; iSX < this.SourceModel.ConnectionPoints.Count; iSX++)
                        {
                            if (this.SourceModel.ConnectionPoints[iSX] == kvp.Key)
                            {
                                this.SourceModel.ConnectionPoints[iSX] = (AConnectionPoint) kvp.Value;
                                // Given the parent scene, the model, and the old and new IDs read
                                // from the original and the clone; it is called even when the ID
                                // did not change.
                                ElementsValidationHelper.UpdateConnectionPointID(this.SourceModel.ParentScene,
                                                                                 this.SourceModel,
                                                                                 ((AConnectionPoint) kvp.Key).ID,
                                                                                 ((AConnectionPoint) kvp.Value).ID);
                            }
                        }
                    }

                    this.OnSourceModelChanged();
                }
            }
        }

        /// <summary>
        /// Asks for confirmation, then removes every selected connection point and refreshes.
        /// </summary>
        private void btnRemoveConnectionPoint_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);

            if (
                MessageBox.Show(this,
                                "Are you sure you want to remove the selected connection point?",
                                "Confirm",
                                MessageBoxButtons.YesNo,
                                MessageBoxIcon.Question) == DialogResult.Yes)
            {
                var aoSelPoints = this.oConnectionPointList.GetSelectedPoints();

                foreach (AConnectionPoint oPoint in aoSelPoints)
                {
                    this.SourceModel.ConnectionPoints.Remove(oPoint);
                }

                this.OnSourceModelChanged();
            }
        }

        private void btnImportProperties_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);
        }

        private void btnAddCPRSAEARadiusLine_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);
            // Added without a dialog, using a point at 0,0 and then 10, 0 and 3 in constructor
            // order, all as Double static values.
            this.SourceModel.Components.Add(
                new CenterPointRadiusStartEndRadiusComponentRadiusComponent(new TwoDimensionalPoint(new StaticValue("0", "Double"), new StaticValue("0", "Double")),
                                                                            new StaticValue("10", "Double"),
                                                                            new StaticValue("0", "Double"),
                                                                            new StaticValue("3", "Double")));
            this.OnSourceModelChanged();
        }

        /// <summary>
        /// Added without a dialog, with start point 0,0, end point 1,1 and radius 1 as Double
        /// static values.
        /// </summary>
        private void btnAddSPREPRadiusComponent_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);
            var oSPREPRadiusComponent = new StartPointRadiusEndPointRadiusComponent();
            oSPREPRadiusComponent.StartPoint = new TwoDimensionalPoint(new StaticValue("0", "Double"),
                                                                       new StaticValue("0", "Double"));
            oSPREPRadiusComponent.EndPoint = new TwoDimensionalPoint(new StaticValue("1", "Double"),
                                                                     new StaticValue("1", "Double"));
            oSPREPRadiusComponent.Radius = new StaticValue("1", "Double");

            this.SourceModel.Components.Add(oSPREPRadiusComponent);

            this.OnSourceModelChanged();
        }

        /// <summary>
        /// Uses the same empty-list check as btnAddLPALLine. Only the end point 1,1 and radius 1
        /// are set before the component is added.
        /// </summary>
        private void btnAddLPREPRadiusComponent_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);

            if (this.SourceModel.Components.Count > 0)
            {
                var oLPREPRadiusComponent = new LastPointRadiusEndPointRadiusComponent();
                oLPREPRadiusComponent.EndPoint = new TwoDimensionalPoint(new StaticValue("1", "Double"),
                                                                         new StaticValue("1", "Double"));
                oLPREPRadiusComponent.Radius = new StaticValue("1", "Double");

                this.SourceModel.Components.Add(oLPREPRadiusComponent);

                this.OnSourceModelChanged();
            }
            else
            {
                MessageBox.Show(this,
                                "You cannot add this type of component until one or more standard components have been added.",
                                "Component Error",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error);
            }
        }

        #endregion

        #endregion

        /// <summary>
        /// Reorders by removing the item and inserting it at NewIndex, so NewIndex indexes the list
        /// after removal: moving A to NewIndex 2 in [A,B,C,D] gives [B,C,A,D]. Items not in
        /// Components are ignored.
        /// </summary>
        private void oComponentList_ItemMoved(object sender, ItemMovedEventArgs e)
        {
            if (this.SourceModel.Components.Contains(e.MovedItem))
            {
                this.SourceModel.Components.Remove(e.MovedItem);
                this.SourceModel.Components.Insert(e.NewIndex, e.MovedItem);
                this.OnSourceModelChanged();
            }
        }

        /// <summary>
        /// Raised by the model itself, so the panel follows FamilyModel even when it changes
        /// outside this control. It only toggles visibility and does not refresh.
        /// </summary>
        private void oSourceModel_FamilyModelChanged(object sender, EventArgs e)
        {
            if (((SimpleModel) this.oSourceModel).FamilyModel)
            {
                this.pnlDefaultFamilyType.Visible = true;
            }
            else
            {
                this.pnlDefaultFamilyType.Visible = false;
            }
        }

        /// <summary>
        /// Runs for user clicks and for the Checked assignment in OnSourceModelChanged; with no
        /// model assigned it only stores the name.
        /// </summary>
        private void cbxFamilyModel_CheckedChanged(object sender, EventArgs e)
        {
            this.UpdateModelID(false);

            if (this.SourceModel != null)
            {
                this.SourceModel.FamilyModel = this.cbxFamilyModel.Checked;
                this.OnSourceModelChanged();
            }
        }

        /// <summary>
        /// Writes the text and refreshes on every validation, even when the text is unchanged,
        /// unlike the inherited type handler.
        /// </summary>
        private void tbxDefaultFamilyType_Validated(object sender, EventArgs e)
        {
            this.UpdateModelID(false);

            if (this.SourceModel != null)
            {
                this.SourceModel.DefaultFamilyType = this.tbxDefaultFamilyType.Text;
                this.OnSourceModelChanged();
            }
        }

        /// <summary>
        /// Rebuilds SelectedComponents from the list box by UniqueID string, then pushes it to the
        /// renderer. The guard keeps this from running while OnSelectedComponentsChanged is
        /// rewriting the list box selection.
        /// </summary>
        private void oComponentList_SelectionChanged(object sender, EventArgs e)
        {
            if (!this.ComponentSelectionChanging)
            {
                this.SelectedComponents.Clear();

                foreach (AComponent oSelComp in this.lbComponents.SelectedItems)
                {
                    foreach (AComponent oComp in this.SourceModel.Components)
                    {
                        var oSrcGUID = oSelComp.UniqueID;
                        if (oSrcGUID.ToString() == oComp.UniqueID.ToString())
                        {
                            this.SelectedComponents.Add(oComp);
                        }
                    }
                }

                this.OnSelectedComponentsChanged();
            }
        }

        /// <summary>
        /// Rebuilds SelectedConnectionPoints from the point list by ID and pushes the result out;
        /// the guard works as for components.
        /// </summary>
        private void oConnectionPointList_SelectionChanged(object sender, EventArgs e)
        {
            if (!this.ConnectionPointSelectionChanging)
            {
                this.SelectedConnectionPoints.Clear();

                foreach (AConnectionPoint oSelPoint in this.oConnectionPointList.GetSelectedPoints())
                {
                    foreach (AConnectionPoint oPoint in this.SourceModel.ConnectionPoints)
                    {
                        if (oSelPoint.ID == oPoint.ID)
                        {
                            this.SelectedConnectionPoints.Add(oPoint);
                        }
                    }
                }

                this.OnSelectedConnectionPointsChanged();
            }
        }

        /// <summary>
        /// Clone-and-swap edit for the components selected in the list box;
        /// SourceModelComponentsChanged is raised before the refresh.
        /// </summary>
        private void btnEditComponentDetails_Click(object sender, EventArgs e)
        {
            this.UpdateModelID(false);

            if (this.lbComponents.SelectedItems.Count > 0)
            {
                var oCompLEF = new AdvancedGraphicalEditPropertyDetailsForm();

                foreach (AComponent oComp in this.lbComponents.SelectedItems)
                {
                    oCompLEF.SourceProperties.Add(
                        new KeyValuePair<AEDMLElement, AEDMLElement>(oComp, (AEDMLElement) oComp.DeepClone()));
                }

                if (oCompLEF.ShowDialog(this) == DialogResult.OK)
                {
                    foreach (KeyValuePair<AEDMLElement, AEDMLElement> kvp in oCompLEF.SourceProperties)
                    {
                        for (int iSX = 0; iSX < this.SourceModel.Components.Count; iSX++)
                        {
                            if (this.SourceModel.Components[iSX] == kvp.Key)
                            {
                                this.SourceModel.Components[iSX] = (AComponent) kvp.Value;
                            }
                        }
                    }

                    this.OnSourceModelComponentsChanged();
                    this.OnSourceModelChanged();
                }
            }
        }

        private void tbxID_Validating(object sender, CancelEventArgs e) {}

        /// <summary>
        /// Writes a dragged point's new coordinates, as Single static values, into the first
        /// connection point with that name. Nothing is refreshed or recompiled here. Points with no
        /// connection point of that ID, such as anchor points, are left unchanged.
        /// </summary>
        private void oComponentRenderer_PointMoved(object sender, PointMovedEventArgs e)
        {
            if (this.SourceModel != null)
            {
                foreach (AConnectionPoint oPoint in this.SourceModel.ConnectionPoints)
                {
                    if (oPoint.ID == e.Name)
                    {
                        oPoint.Point.X = new StaticValue(e.Point.X.ToString(), "Single");
                        oPoint.Point.Y = new StaticValue(e.Point.Y.ToString(), "Single");
                        break;
                    }
                }
            }
        }

        private void btnEditConnectionPoint_EnabledChanged(object sender, EventArgs e) {}
    }
}
