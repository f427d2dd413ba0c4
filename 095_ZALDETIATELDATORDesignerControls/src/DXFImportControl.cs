/*
 * Lets the user pick one or more DXF files and turns each file into an ordered list of core line
 * and arc components, reporting the results through events. The path box holds ';'-separated
 * paths, and every edit re-checks that each path exists and turns the Import button on or off.
 * Pressing Import starts LoadDXFComponents on a thread-pool thread through a delegate's
 * BeginInvoke. The loader reads the option controls, converts DXF primes into library components,
 * optionally sorts them, and rebuilds them as core components with fixed values. Status updates
 * and the completion event go back to the UI thread through Invoke, and the completion callback
 * hides the status panel before raising DXFImportComplete with one item per file.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using DorroTo.RenderControl.Primes;
using ZALDETIA.TELDATORCore;
using ZALDETIA.TELDATORCore.Elements.Component;
using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Value;
using WeltaRia.PKLibrary;
using LineComponent = WeltaRia.PKLibrary.LineComponent;
using RadiusComponent = WeltaRia.PKLibrary.RadiusComponent;
using IComponent = WeltaRia.PKLibrary.IComponent;
using ComponentTypes = WeltaRia.PKLibrary.ComponentTypes;

namespace ZALDETIA.TELDATORDesigner.Controls
{
    public class DXFImportControl : UserControl
    {
        #region Constructors

        public DXFImportControl()
        {
            InitializeComponent();

            // Setting the text raises TextChanged, which InitializeComponent has already wired, so
            // OnFilePathChanged runs here. The Desktop folder is a directory, File.Exists returns
            // false for it, and so Import stays disabled until real files are chosen.
            this.tbxDXFPath.Text = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
        }

        #endregion
        
        #region Events

        #region FilePathChanged Event
        public event EventHandler FilePathChanged;
        #endregion

        #region BeginingDXFImport Event
        public event EventHandler BeginingDXFImport;
        #endregion

        #region DXFImported Event
        public event EventHandler<DXFImportedEventArgs> DXFImported;
        #endregion

        #region DXFImportComplete Event
        /// <summary>
        /// Raised once per import on the UI thread. It carries one DXFImportItem per path, or an
        /// empty array when loading threw.
        /// </summary>
        public event EventHandler<DXFImportCompleteEventArgs> DXFImportComplete;
        #endregion

        #region ComponentImportOptionsModified Event
        public event EventHandler ComponentImportOptionsModified;
        #endregion

        #region AutoSortChanged Event
        public event EventHandler AutoSortChanged;
        #endregion

        #region Canceled Event
        public event EventHandler Canceled;
        #endregion

        #endregion

        #region Properties
        
        /// <summary>
        /// Read-only despite its name; it reports the Auto Calculate Shapes box so the host can
        /// read it. LoadDXFComponents does not consult it.
        /// </summary>
        public bool SetAutoCalculateShapeChecked { get { return this.cbxAutoCalculateShape.Checked; } }

        public bool SetCloseShapeChecked { get { return this.cbxCloseShapes.Checked; } }

        #endregion
        
        #region Load DXF Components
        #region Public / Protected

        #region Load Methods
        /// <summary>
        /// Signature used to run LoadDXFComponents asynchronously. The same delegate instance is
        /// passed as the async state, so EndLoadDXFComponents can call EndInvoke on it.
        /// </summary>
        public delegate DXFImportItem[] LoadDXFComponentsDelegate(String[] FileNames);
        private void BeginLoadDXFComponents(string[] FileNames)
        {
            LoadDXFComponentsDelegate LoadDXFCallback = new LoadDXFComponentsDelegate(this.LoadDXFComponents);
            // Returns at once. LoadDXFComponents runs on a thread-pool thread, and
            // EndLoadDXFComponents also runs off the UI thread when it finishes, which is why the
            // status and completion paths marshal back through Invoke.
            LoadDXFCallback.BeginInvoke(FileNames, new AsyncCallback(EndLoadDXFComponents), LoadDXFCallback);
        }
        /// <summary>
        /// Builds one DXFImportItem per file name, in input order. Each file's containers are
        /// flattened layer by layer into a GeneralShapeParametric and optionally sorted. They are
        /// then rebuilt as core components whose numbers are ToString text wrapped in StaticValue
        /// and tagged "Double". The option controls are read again for every file inside this loop.
        /// </summary>
        private DXFImportItem[] LoadDXFComponents(string[] FileNames)
        {
            List<DXFImportItem> nImportItems = new List<DXFImportItem>();
            int nImportProgress = 0;
            List<AComponent> GeneratedComponentPath;
            ArrayList GeneratedContainers;
            GeneralShapeParametric TestGSP;
            PrimeContainer nContainer;
            LayerContainer nLayer;
            DrawLine nDrawLine;
            DrawArc nDrawArc;
            int GeneratedLines, GeneratedRadiusComponents;
            AComponent GeneratedComponent;
            LineComponent CurrentLineComp;
            VectorComponent CurrentVectorComponent;
            RadiusComponent CurrentRadComp;

            foreach (String nFile in FileNames)
            {
                // Incremented before reporting, so for three files the bar reads 1, 2, 3 out of 3.
                // The message names the file that is about to be read, not the one just finished.
                nImportProgress++;
                this.UpdateLoadStatus(true, 0, FileNames.Length, nImportProgress, "Importing \"" + nFile + "\"...");
                GeneratedComponentPath = new List<AComponent>();
                GeneratedContainers = CoreRoutines.GeneratePrimeContainersFromDXF(nFile);
                if (GeneratedContainers != null)
                {
                    GeneratedComponentPath.Clear();
                    TestGSP = new GeneralShapeParametric();
                    foreach (PrimeContainer loopContainer in GeneratedContainers)
                    {
                        foreach (LayerContainer loopLayer in loopContainer.oLayers)
                        {
                            foreach (object loopPrime in loopLayer.oPrimes)
                            {
                                // Primes are matched by their runtime type name. Anything other
                                // than DrawLine or DrawArc is dropped and produces no component.
                                switch (loopPrime.GetType().Name)
                                {
                                    case "DrawLine":
                                        nDrawLine = (DrawLine)loopPrime;
                                        TestGSP.Components.Add(new LineComponent(nDrawLine));
                                        break;
                                    case "DrawArc":
                                        nDrawArc = (DrawArc)loopPrime;
                                        TestGSP.Components.Add(new RadiusComponent(nDrawArc, true));
                                        break;
                                }
                            }
                        }
                    }

                    // Sorting happens on the library components before any IDs or linking are
                    // assigned, so the numbering and the first-line choice below follow the sorted
                    // order.
                    if (this.cbxAutoSort.Checked)
                    {
                        TestGSP.SortComponentsClockwise();
                    }

                    GeneratedLines = 1;
                    GeneratedRadiusComponents = 1;
                    foreach (IComponent currentComponent in TestGSP.Components)
                    {
                        GeneratedComponent = null;
                        switch (currentComponent.ComponentType)
                        {
                            case ComponentTypes.Line:
                                CurrentLineComp = (LineComponent)currentComponent;
                                if (this.radLineStandardImport.Checked)
                                {
                                    GeneratedComponent = new ZALDETIA.TELDATORCore.Elements.Component.LineComponent.StartPointEndPointLineComponent(
                                        new TwoDimensionalPoint(
                                            (AValue)new StaticValue(CurrentLineComp.StartPoint.X.ToString(), "Double"),
                                            (AValue)new StaticValue(CurrentLineComp.StartPoint.Y.ToString(), "Double")),
                                        new TwoDimensionalPoint(
                                            (AValue)new StaticValue(CurrentLineComp.EndPoint.X.ToString(), "Double"),
                                            (AValue)new StaticValue(CurrentLineComp.EndPoint.Y.ToString(), "Double")));
                                }
                                else if (this.radLinkedLengthAngleImport.Checked)
                                {
                                    // Turns the segment into a magnitude and a direction; for
                                    // example, (0,0) to (3,4) gives a magnitude of 5.
                                    CurrentVectorComponent = new VectorComponent();
                                    CurrentVectorComponent.GenerateFromStartPointEndPoint(CurrentLineComp.StartPoint, CurrentLineComp.EndPoint);
                                    // The count includes arcs and restarts for each file, so only
                                    // the first component of a file is anchored at the origin
                                    // (0,0) rather than at its DXF start point. Every later line
                                    // carries only its length and direction.
                                    if (GeneratedComponentPath.Count > 0)
                                    {
                                        GeneratedComponent = new ZALDETIA.TELDATORCore.Elements.Component.LineComponent.LastPointLengthAngleLineComponent(
                                            (AValue)new StaticValue(CurrentVectorComponent.Magnitude.ToString(), "Double"),
                                            (AValue)new StaticValue(CurrentVectorComponent.Direction.ToString(), "Double"));
                                    }
                                    else
                                    {
                                        GeneratedComponent = new ZALDETIA.TELDATORCore.Elements.Component.LineComponent.StartPointLengthAngleLineComponent(
                                            new TwoDimensionalPoint((AValue)new StaticValue("0", "Double"), (AValue)new StaticValue("0", "Double")),
                                            (AValue)new StaticValue(CurrentVectorComponent.Magnitude.ToString(), "Double"),
                                            (AValue)new StaticValue(CurrentVectorComponent.Direction.ToString(), "Double"));
                                    }
                                }

                                GeneratedComponent.ID = "Line " + GeneratedLines.ToString();
                                GeneratedLines++;

                                break;
                            case ComponentTypes.Radius:
                                CurrentRadComp = (RadiusComponent)currentComponent;
                                if (this.radRadiusStandardImport.Checked)
                                {
                                    GeneratedComponent = new ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent.CenterPointRadiusStartEndRadiusComponentRadiusComponent(
                                        new TwoDimensionalPoint(
                                            (AValue)new StaticValue(CurrentRadComp.CenterPoint.X.ToString(), "Double"),
                                            (AValue)new StaticValue(CurrentRadComp.CenterPoint.Y.ToString(), "Double")),
                                        (AValue)new StaticValue(CurrentRadComp.Radius.ToString(), "Double"),
                                        (AValue)new StaticValue(CurrentRadComp.StartAngle.ToString(), "Double"),
                                        (AValue)new StaticValue(CurrentRadComp.EndAngle.ToString(), "Double"));
                                }
                                GeneratedComponent.ID = "Arc " + GeneratedRadiusComponents.ToString();
                                GeneratedRadiusComponents++;
                                break;
                        }
                        // A component whose type is neither Line nor Radius leaves
                        // GeneratedComponent null and is skipped here.
                        if (GeneratedComponent != null)
                        {
                            GeneratedComponentPath.Add(GeneratedComponent);
                        }
                    }
                }
                // Runs whether or not any containers were generated, so the result has exactly one
                // item per file name, possibly with an empty component array.
                nImportItems.Add(new DXFImportItem(nFile, GeneratedComponentPath.ToArray()));
            }
            return nImportItems.ToArray();
        }
        /// <summary>
        /// Hides the status panel first. EndInvoke then rethrows any exception raised inside
        /// LoadDXFComponents. In that case an error box is shown and an empty array is reported, so
        /// DXFImportComplete is raised on both success and failure.
        /// </summary>
        private void EndLoadDXFComponents(IAsyncResult Result)
        {
            this.UpdateLoadStatus(false, 0, 0, 0, String.Empty);
            LoadDXFComponentsDelegate DXFLoadResult = Result.AsyncState as LoadDXFComponentsDelegate;
            DXFImportItem[] ImportedModels;
            try
            {
                ImportedModels = DXFLoadResult.EndInvoke(Result);
            }
            catch (Exception ex)
            {
                ImportedModels = new DXFImportItem[0];
                // Invoke blocks this thread until the user dismisses the box, so the completion
                // event is raised only after the dialog closes.
                this.Invoke(new MethodInvoker(delegate
                {
                    MessageBox.Show(this, "Unable to import the selected DXF files: " + ex.Message, "Import Error", MessageBoxButtons.OK);
                }));
            }
            this.RaiseDXFImportedCompleteEvent(ImportedModels);
        }
        #endregion

        #region Status Updates
        public delegate void UpdateImportStatusVisibilityDelegate(Boolean Visible);
        /// <summary>
        /// Each helper checks InvokeRequired on its own control and re-calls itself through Invoke
        /// when off the UI thread, so this method can be called from either thread.
        /// </summary>
        private void UpdateLoadStatus(Boolean Visible, Int32 ProgressMinValue, Int32 ProgressMaxValue, Int32 ProgressValue, String StatusMessage)
        {
            this.UpdateLoadStatusVisibility(Visible);
            this.UpdateLoadStatusMessage(StatusMessage);
            this.UpdateLoadStatusProgressBar(ProgressMinValue, ProgressMaxValue, ProgressValue);
        }
        private void UpdateLoadStatusVisibility(Boolean Visible)
        {
            if (this.pnlImportingStatus.InvokeRequired)
            {
                UpdateImportStatusVisibilityDelegate StatusUpdate = new UpdateImportStatusVisibilityDelegate(this.UpdateLoadStatusVisibility);
                this.pnlImportingStatus.Invoke(StatusUpdate, Visible);
            }
            else
            {
                this.pnlImportingStatus.Visible = Visible;
            }
        }
        public delegate void UpdateImportStatusMessageDelegate(String StatusMessage);
        private void UpdateLoadStatusMessage(String StatusMessage)
        {
            if (this.lblImportStatusMessage.InvokeRequired)
            {
                UpdateImportStatusMessageDelegate StatusUpdate = new UpdateImportStatusMessageDelegate(this.UpdateLoadStatusMessage);
                this.lblImportStatusMessage.Invoke(StatusUpdate, StatusMessage);
            }
            else
            {
                this.lblImportStatusMessage.Text = StatusMessage;
            }
        }
        public delegate void UpdateImportStatusProgressBarDelegate(Int32 MinValue, Int32 MaxValue, Int32 Value);
        private void UpdateLoadStatusProgressBar(Int32 MinValue, Int32 MaxValue, Int32 Value)
        {
            if (this.pbImportProgress.InvokeRequired)
            {
                UpdateImportStatusProgressBarDelegate StatusUpdate = new UpdateImportStatusProgressBarDelegate(this.UpdateLoadStatusProgressBar);
                this.pbImportProgress.Invoke(StatusUpdate, MinValue, MaxValue, Value);
            }
            else
            {
                // Minimum and Maximum are set before Value so that Value falls inside the new
                // range; ProgressBar rejects a Value outside it. The loader keeps Value between 1
                // and the file count, and the final reset uses 0, 0, 0.
                this.pbImportProgress.Minimum = MinValue;
                this.pbImportProgress.Maximum = MaxValue;
                this.pbImportProgress.Value = Value;
            }
        }
        #endregion

        #region Event Raisers

        public delegate void RaiseDXFImportedEventDelegate(DXFImportItem[] ImportedModels);
        /// <summary>
        /// Re-enters itself on the UI thread so DXFImportComplete handlers can touch controls
        /// directly.
        /// </summary>
        private void RaiseDXFImportedCompleteEvent(DXFImportItem[] ImportedModels)
        {
            if (this.InvokeRequired)
            {
                RaiseDXFImportedEventDelegate RaiseDXFImported = new RaiseDXFImportedEventDelegate(this.RaiseDXFImportedCompleteEvent);
                this.Invoke(RaiseDXFImported, new object[] { ImportedModels });
            }
            else
            {
                this.OnDXFImportComplete(ImportedModels);
            }
        }

        /// <summary>
        /// Import is enabled first and then disabled if any listed path is not an existing file.
        /// With empty text the split yields no entries, so Import stays enabled and an import would
        /// return an empty result.
        /// </summary>
        protected virtual void OnFilePathChanged()
        {
            this.btnImport.Enabled = true;
            foreach (String nFile in this.tbxDXFPath.Text.Split(new String[] { ";" }, StringSplitOptions.RemoveEmptyEntries))
            {
                if (!File.Exists(nFile))
                {
                    this.btnImport.Enabled = false;
                }
            }
            if (this.FilePathChanged != null)
            {
                this.FilePathChanged(this, new EventArgs());
            }
        }
        /// <summary>
        /// The load is started before BeginingDXFImport is raised, so the worker may already be
        /// running when handlers see the event.
        /// </summary>
        protected virtual void OnBeginingDXFImport()
        {
            this.BeginLoadDXFComponents(this.tbxDXFPath.Text.Split(new String[] { ";" }, StringSplitOptions.RemoveEmptyEntries));
            if (this.BeginingDXFImport != null)
            {
                this.BeginingDXFImport(this, new EventArgs());
            }
        }
        protected virtual void OnDXFImported(String FileName, AComponent[] LoadedComponents)
        {
            if (this.DXFImported != null)
            {
                this.DXFImported(this, new DXFImportedEventArgs(FileName, LoadedComponents));
            }
        }
        protected virtual void OnDXFImportComplete(DXFImportItem[] ImportedModels)
        {
            if (this.DXFImportComplete != null)
            {
                this.DXFImportComplete(this, new DXFImportCompleteEventArgs(ImportedModels));
            }
        }
        /// <summary>
        /// Linked options force auto sort on. Setting Checked raises CheckedChanged and so
        /// OnAutoSortChanged, which raises AutoSortChanged without a prompt because the box is
        /// checked. Radio buttons raise CheckedChanged both for the button losing the check and for
        /// the one gaining it, so one switch calls this method twice.
        /// </summary>
        protected virtual void OnComponentImportOptionsModified()
        {
            if (this.radLineLinkedEndPointImport.Checked || this.radLinkedLengthAngleImport.Checked)
            {
                this.cbxAutoSort.Checked = true;
            }
            if (this.ComponentImportOptionsModified != null)
            {
                this.ComponentImportOptionsModified(this, new EventArgs());
            }
        }
        /// <summary>
        /// Only unchecking the box while a linked option is selected prompts the user. Answering No
        /// re-checks the box, which re-enters this method through CheckedChanged and raises
        /// AutoSortChanged; the outer call then raises it again.
        /// </summary>
        protected virtual void OnAutoSortChanged()
        {
            if (!this.cbxAutoSort.Checked)
            {
                if (this.radLineLinkedEndPointImport.Checked || this.radLinkedLengthAngleImport.Checked)
                {
                    if (MessageBox.Show(this, "Sorting DXF lines during import is highly recommended when using a \"Linked\" import option.  " +
                        "Are you sure you want to remove auto sorting?", "Import Warning", MessageBoxButtons.YesNo) == DialogResult.No)
                    {
                        this.cbxAutoSort.Checked = true;
                    }
                }
            }
            if (this.AutoSortChanged != null)
            {
                this.AutoSortChanged(this, new EventArgs());
            }
        }
        protected virtual void OnCanceled()
        {
            if (this.Canceled != null)
            {
                this.Canceled(this, new EventArgs());
            }
        }
        #endregion

        #endregion
        #endregion

        #region UI
        #region Event Handlers
        private void btnBrowse_Click(object sender, EventArgs e)
        {
            if (this.ofdBrowse.ShowDialog(this) == DialogResult.OK)
            {
                // The file names are joined with ';' to match the separator that OnFilePathChanged
                // and OnBeginingDXFImport split on. Changing the text triggers validation of the
                // new paths.
                this.tbxDXFPath.Text = String.Join(";", this.ofdBrowse.FileNames);
            }
        }
        private void btnImport_Click(object sender, EventArgs e)
        {
            this.OnBeginingDXFImport();
        }
        private void tbxDXFPath_TextChanged(object sender, EventArgs e)
        {
            this.OnFilePathChanged();
        }
        private void radLineStandardImport_CheckedChanged(object sender, EventArgs e)
        {
            this.OnComponentImportOptionsModified();
        }
        private void radLineLinkedEndPointImport_CheckedChanged(object sender, EventArgs e)
        {
            this.OnComponentImportOptionsModified();
        }
        private void radLinkedLengthAngleImport_CheckedChanged(object sender, EventArgs e)
        {
            this.OnComponentImportOptionsModified();
        }
        private void radRadiusStandardImport_CheckedChanged(object sender, EventArgs e)
        {
            this.OnComponentImportOptionsModified();
        }
        private void cbxAutoSort_CheckedChanged(object sender, EventArgs e)
        {
            this.OnAutoSortChanged();
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.OnCanceled();
        }
        #endregion

        #region Visuals
        /// <summary>
        /// Disposes the designer container if there is one, then lets the base class dispose the
        /// child controls.
        /// </summary>
        protected override void Dispose(Boolean disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Builds the layout. Top-docked controls stack in reverse order of adding, so label1,
        /// added last, sits at the top and panel6 with the buttons sits at the bottom. Handlers are
        /// wired here, before the constructor sets the path text. The radius option group is
        /// hidden, Linked - End Point is disabled, and Import starts disabled.
        /// </summary>
        private void InitializeComponent()
        {
            groupBox3 = new GroupBox();
            cbxCloseShapes = new CheckBox();
            cbxAutoCalculateShape = new CheckBox();
            cbxAutoSort = new CheckBox();
            groupBox2 = new GroupBox();
            radRadiusStandardImport = new RadioButton();
            pnlImportingStatus = new Panel();
            pbImportProgress = new ProgressBar();
            panel5 = new Panel();
            lblImportStatusMessage = new Label();
            panel2 = new Panel();
            groupBox1 = new GroupBox();
            radLinkedLengthAngleImport = new RadioButton();
            radLineLinkedEndPointImport = new RadioButton();
            radLineStandardImport = new RadioButton();
            panel1 = new Panel();
            tbxDXFPath = new TextBox();
            panel4 = new Panel();
            btnBrowse = new Button();
            label1 = new Label();
            btnImport = new Button();
            panel3 = new Panel();
            btnCancel = new Button();
            ofdBrowse = new OpenFileDialog();
            panel6 = new Panel();
            groupBox3.SuspendLayout();
            groupBox2.SuspendLayout();
            pnlImportingStatus.SuspendLayout();
            panel2.SuspendLayout();
            groupBox1.SuspendLayout();
            panel1.SuspendLayout();
            panel6.SuspendLayout();
            SuspendLayout();
            // 
            // groupBox3
            // 
            groupBox3.AutoSize = true;
            groupBox3.Controls.Add(cbxCloseShapes);
            groupBox3.Controls.Add(cbxAutoCalculateShape);
            groupBox3.Controls.Add(cbxAutoSort);
            groupBox3.Dock = DockStyle.Top;
            groupBox3.Location = new Point(0, 176);
            groupBox3.Name = "groupBox3";
            groupBox3.Size = new Size(535, 80);
            groupBox3.TabIndex = 5;
            groupBox3.TabStop = false;
            groupBox3.Text = "Misc Options";
            // 
            // cbxCloseShapes
            // 
            cbxCloseShapes.AutoSize = true;
            cbxCloseShapes.Dock = DockStyle.Top;
            cbxCloseShapes.Location = new Point(3, 60);
            cbxCloseShapes.Name = "cbxCloseShapes";
            cbxCloseShapes.Size = new Size(529, 17);
            cbxCloseShapes.TabIndex = 2;
            cbxCloseShapes.Text = "Close Shapes";
            cbxCloseShapes.UseVisualStyleBackColor = true;
            // 
            // cbxAutoCalculateShape
            // 
            cbxAutoCalculateShape.AutoSize = true;
            cbxAutoCalculateShape.Dock = DockStyle.Top;
            cbxAutoCalculateShape.Location = new Point(3, 38);
            cbxAutoCalculateShape.Name = "cbxAutoCalculateShape";
            cbxAutoCalculateShape.Padding = new Padding(0, 0, 0, 5);
            cbxAutoCalculateShape.Size = new Size(529, 22);
            cbxAutoCalculateShape.TabIndex = 1;
            cbxAutoCalculateShape.Text = "Auto Calculate Shapes";
            cbxAutoCalculateShape.UseVisualStyleBackColor = true;
            // 
            // cbxAutoSort
            // 
            cbxAutoSort.AutoSize = true;
            cbxAutoSort.Dock = DockStyle.Top;
            cbxAutoSort.Location = new Point(3, 16);
            cbxAutoSort.Name = "cbxAutoSort";
            cbxAutoSort.Padding = new Padding(0, 0, 0, 5);
            cbxAutoSort.Size = new Size(529, 22);
            cbxAutoSort.TabIndex = 0;
            cbxAutoSort.Text = "Auto Sort Components";
            cbxAutoSort.UseVisualStyleBackColor = true;
            cbxAutoSort.CheckedChanged += new EventHandler(this.cbxAutoSort_CheckedChanged);
            // 
            // groupBox2
            // 
            groupBox2.AutoSize = true;
            groupBox2.Controls.Add(radRadiusStandardImport);
            groupBox2.Dock = DockStyle.Top;
            groupBox2.Location = new Point(0, 130);
            groupBox2.Name = "groupBox2";
            groupBox2.Size = new Size(535, 46);
            groupBox2.TabIndex = 4;
            groupBox2.TabStop = false;
            groupBox2.Text = "Radius Component Import Options";
            groupBox2.Visible = false;
            // 
            // radRadiusStandardImport
            // 
            radRadiusStandardImport.AutoSize = true;
            radRadiusStandardImport.Checked = true;
            radRadiusStandardImport.Dock = DockStyle.Top;
            radRadiusStandardImport.Location = new Point(3, 16);
            radRadiusStandardImport.Name = "radRadiusStandardImport";
            radRadiusStandardImport.Padding = new Padding(0, 0, 0, 10);
            radRadiusStandardImport.Size = new Size(529, 27);
            radRadiusStandardImport.TabIndex = 0;
            radRadiusStandardImport.TabStop = true;
            radRadiusStandardImport.Text = "Standard Import";
            radRadiusStandardImport.UseVisualStyleBackColor = true;
            radRadiusStandardImport.CheckedChanged += new EventHandler(this.radRadiusStandardImport_CheckedChanged);
            // 
            // pnlImportingStatus
            // 
            pnlImportingStatus.AutoSize = true;
            pnlImportingStatus.Controls.Add(pbImportProgress);
            pnlImportingStatus.Controls.Add(panel5);
            pnlImportingStatus.Controls.Add(lblImportStatusMessage);
            pnlImportingStatus.Dock = DockStyle.Top;
            pnlImportingStatus.Location = new Point(0, 256);
            pnlImportingStatus.Name = "pnlImportingStatus";
            pnlImportingStatus.Size = new Size(535, 41);
            pnlImportingStatus.TabIndex = 5;
            pnlImportingStatus.Visible = false;
            // 
            // pbImportProgress
            // 
            pbImportProgress.Dock = DockStyle.Top;
            pbImportProgress.Location = new Point(0, 18);
            pbImportProgress.Name = "pbImportProgress";
            pbImportProgress.Size = new Size(535, 23);
            pbImportProgress.TabIndex = 0;
            // 
            // panel5
            // 
            panel5.Dock = DockStyle.Top;
            panel5.Location = new Point(0, 13);
            panel5.Name = "panel5";
            panel5.Size = new Size(535, 5);
            panel5.TabIndex = 3;
            // 
            // lblImportStatusMessage
            // 
            lblImportStatusMessage.AutoSize = true;
            lblImportStatusMessage.Dock = DockStyle.Top;
            lblImportStatusMessage.Location = new Point(0, 0);
            lblImportStatusMessage.Name = "lblImportStatusMessage";
            lblImportStatusMessage.Size = new Size(59, 13);
            lblImportStatusMessage.TabIndex = 1;
            lblImportStatusMessage.Text = "Importing...";
            // 
            // panel2
            // 
            panel2.AutoSize = true;
            panel2.Controls.Add(groupBox1);
            panel2.Dock = DockStyle.Top;
            panel2.Location = new Point(0, 37);
            panel2.Name = "panel2";
            panel2.Padding = new Padding(0, 3, 0, 3);
            panel2.Size = new Size(535, 93);
            panel2.TabIndex = 3;
            // 
            // groupBox1
            // 
            groupBox1.AutoSize = true;
            groupBox1.Controls.Add(radLinkedLengthAngleImport);
            groupBox1.Controls.Add(radLineLinkedEndPointImport);
            groupBox1.Controls.Add(radLineStandardImport);
            groupBox1.Dock = DockStyle.Top;
            groupBox1.Location = new Point(0, 3);
            groupBox1.Name = "groupBox1";
            groupBox1.Padding = new Padding(3, 3, 3, 10);
            groupBox1.Size = new Size(535, 87);
            groupBox1.TabIndex = 0;
            groupBox1.TabStop = false;
            groupBox1.Text = "Line Component Import Options";
            // 
            // radLinkedLengthAngleImport
            // 
            radLinkedLengthAngleImport.AutoSize = true;
            radLinkedLengthAngleImport.Dock = DockStyle.Top;
            radLinkedLengthAngleImport.Location = new Point(3, 60);
            radLinkedLengthAngleImport.Name = "radLinkedLengthAngleImport";
            radLinkedLengthAngleImport.Size = new Size(529, 17);
            radLinkedLengthAngleImport.TabIndex = 2;
            radLinkedLengthAngleImport.Text = "Linked - Length / Angle";
            radLinkedLengthAngleImport.UseVisualStyleBackColor = true;
            radLinkedLengthAngleImport.CheckedChanged += new EventHandler(this.radLinkedLengthAngleImport_CheckedChanged);
            // 
            // radLineLinkedEndPointImport
            // 
            radLineLinkedEndPointImport.AutoSize = true;
            radLineLinkedEndPointImport.Dock = DockStyle.Top;
            radLineLinkedEndPointImport.Enabled = false;
            radLineLinkedEndPointImport.Location = new Point(3, 38);
            radLineLinkedEndPointImport.Name = "radLineLinkedEndPointImport";
            radLineLinkedEndPointImport.Padding = new Padding(0, 0, 0, 5);
            radLineLinkedEndPointImport.Size = new Size(529, 22);
            radLineLinkedEndPointImport.TabIndex = 1;
            radLineLinkedEndPointImport.Text = "Linked - End Point";
            radLineLinkedEndPointImport.UseVisualStyleBackColor = true;
            radLineLinkedEndPointImport.CheckedChanged += new EventHandler(this.radLineLinkedEndPointImport_CheckedChanged);
            // 
            // radLineStandardImport
            // 
            radLineStandardImport.AutoSize = true;
            radLineStandardImport.Checked = true;
            radLineStandardImport.Dock = DockStyle.Top;
            radLineStandardImport.Location = new Point(3, 16);
            radLineStandardImport.Name = "radLineStandardImport";
            radLineStandardImport.Padding = new Padding(0, 0, 0, 5);
            radLineStandardImport.Size = new Size(529, 22);
            radLineStandardImport.TabIndex = 0;
            radLineStandardImport.TabStop = true;
            radLineStandardImport.Text = "Standard Import";
            radLineStandardImport.UseVisualStyleBackColor = true;
            radLineStandardImport.CheckedChanged += new EventHandler(this.radLineStandardImport_CheckedChanged);
            // 
            // panel1
            // 
            panel1.Controls.Add(tbxDXFPath);
            panel1.Controls.Add(panel4);
            panel1.Controls.Add(btnBrowse);
            panel1.Dock = DockStyle.Top;
            panel1.Location = new Point(0, 13);
            panel1.Name = "panel1";
            panel1.Size = new Size(535, 24);
            panel1.TabIndex = 2;
            // 
            // tbxDXFPath
            // 
            tbxDXFPath.Dock = DockStyle.Bottom;
            tbxDXFPath.Location = new Point(0, 4);
            tbxDXFPath.Name = "tbxDXFPath";
            tbxDXFPath.Size = new Size(449, 20);
            tbxDXFPath.TabIndex = 0;
            tbxDXFPath.TextChanged += new EventHandler(this.tbxDXFPath_TextChanged);
            // 
            // panel4
            // 
            panel4.Dock = DockStyle.Right;
            panel4.Location = new Point(449, 0);
            panel4.Name = "panel4";
            panel4.Size = new Size(5, 24);
            panel4.TabIndex = 3;
            // 
            // btnBrowse
            // 
            btnBrowse.Dock = DockStyle.Right;
            btnBrowse.Location = new Point(454, 0);
            btnBrowse.Name = "btnBrowse";
            btnBrowse.Size = new Size(81, 24);
            btnBrowse.TabIndex = 1;
            btnBrowse.Text = "&Browse...";
            btnBrowse.UseVisualStyleBackColor = true;
            btnBrowse.Click += new EventHandler(this.btnBrowse_Click);
            // 
            // label1
            // 
            label1.AutoSize = true;
            label1.Dock = DockStyle.Top;
            label1.Location = new Point(0, 0);
            label1.Name = "label1";
            label1.Size = new Size(76, 13);
            label1.TabIndex = 6;
            label1.Text = "DXF file paths:";
            // 
            // btnImport
            // 
            btnImport.Dock = DockStyle.Right;
            btnImport.Enabled = false;
            btnImport.Location = new Point(368, 3);
            btnImport.Name = "btnImport";
            btnImport.Size = new Size(81, 26);
            btnImport.TabIndex = 2;
            btnImport.Text = "&Import";
            btnImport.UseVisualStyleBackColor = true;
            btnImport.Click += new EventHandler(this.btnImport_Click);
            // 
            // panel3
            // 
            panel3.Dock = DockStyle.Right;
            panel3.Location = new Point(449, 3);
            panel3.Name = "panel3";
            panel3.Size = new Size(5, 26);
            panel3.TabIndex = 4;
            // 
            // btnCancel
            // 
            btnCancel.Dock = DockStyle.Right;
            btnCancel.Location = new Point(454, 3);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new Size(81, 26);
            btnCancel.TabIndex = 3;
            btnCancel.Text = "&Cancel";
            btnCancel.UseVisualStyleBackColor = true;
            btnCancel.Click += new EventHandler(this.btnCancel_Click);
            // 
            // ofdBrowse
            // 
            ofdBrowse.Filter = "DXF files|*.dxf";
            ofdBrowse.Multiselect = true;
            ofdBrowse.Title = "Select DXF File";
            // 
            // panel6
            // 
            panel6.Controls.Add(btnImport);
            panel6.Controls.Add(panel3);
            panel6.Controls.Add(btnCancel);
            panel6.Dock = DockStyle.Top;
            panel6.Location = new Point(0, 297);
            panel6.Name = "panel6";
            panel6.Padding = new Padding(0, 3, 0, 0);
            panel6.Size = new Size(535, 29);
            panel6.TabIndex = 7;
            // 
            // DXFImportControl
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            Controls.Add(panel6);
            Controls.Add(pnlImportingStatus);
            Controls.Add(groupBox3);
            Controls.Add(groupBox2);
            Controls.Add(panel2);
            Controls.Add(panel1);
            Controls.Add(label1);
            Name = "DXFImportControl";
            Size = new Size(535, 329);
            groupBox3.ResumeLayout(false);
            groupBox3.PerformLayout();
            groupBox2.ResumeLayout(false);
            groupBox2.PerformLayout();
            pnlImportingStatus.ResumeLayout(false);
            pnlImportingStatus.PerformLayout();
            panel2.ResumeLayout(false);
            panel2.PerformLayout();
            groupBox1.ResumeLayout(false);
            groupBox1.PerformLayout();
            panel1.ResumeLayout(false);
            panel1.PerformLayout();
            panel6.ResumeLayout(false);
            ResumeLayout(false);
            PerformLayout();
        }
        #region Controls

        private GroupBox groupBox3;
        private CheckBox cbxCloseShapes;
        private CheckBox cbxAutoCalculateShape;
        private CheckBox cbxAutoSort;
        private GroupBox groupBox2;
        private RadioButton radRadiusStandardImport;
        /// <summary>
        /// Shown by the loader while files are being imported and hidden again when
        /// EndLoadDXFComponents runs.
        /// </summary>
        private Panel pnlImportingStatus;
        private ProgressBar pbImportProgress;
        private Panel panel5;
        private Label lblImportStatusMessage;
        private Panel panel2;
        private GroupBox groupBox1;
        private RadioButton radLinkedLengthAngleImport;
        private RadioButton radLineLinkedEndPointImport;
        private RadioButton radLineStandardImport;
        private Panel panel1;
        private TextBox tbxDXFPath;
        private Panel panel4;
        private Button btnBrowse;
        private Label label1;
        private Button btnImport;
        private Panel panel3;
        private Button btnCancel;
        private OpenFileDialog ofdBrowse;
        /// <summary>
        /// Disposed in Dispose when it is set; InitializeComponent does not assign it.
        /// </summary>
        private IContainer components;
        private Panel panel6;
        #endregion
        #endregion
        #endregion
    }
}
