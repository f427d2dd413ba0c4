/*
 * Builds the glass-layer editing panel. Each layer in the shared stained-glass model gets a tab
 * with a property grid for the layer and its pieces, followed by an Explore Layers tab. The
 * generation options panel is shown only when the model has no layers. Initialize takes the shared
 * model, renderer and data access from SGHelper and must run before Reload, which rebuilds every
 * tab from the model. Grid edits come back through OnPropChanged and OnButtonClick, which change
 * layers, pieces and prime containers in place and then ask the host to redraw through
 * GlassModifiedRefresh or the part-number events. OnImageSelected works in the other direction,
 * from a picked image to its tab and grid entry, and CheckPartNumbers collects pieces whose part
 * number is missing from the glass catalog.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Text.RegularExpressions;
using System.Windows.Forms;


using ZALDETIA.CommonLibrary;
using WeltaRia;
using WeltaRia.Data;
using DorroTo.PropControl;
using DorroTo.RenderControl.Primes;

namespace WeltaRia.DEC
{
   public class SGGlassLayer : UserControl
   {
      /// <summary>
      /// Raised with a progress text and then with an empty string to clear it. The control invokes
      /// it directly, so the host must attach a handler before Initialize or Reload runs.
      /// </summary>
      public delegate void OnUpdateStatus(string status);
      public event OnUpdateStatus UpdateStatus;

      public delegate void OnPiecePartNumberChanged(string PieceName);
      public event OnPiecePartNumberChanged PiecePartNumberChanged;

      public delegate void OnLayerPartNumberChanged(string LayerName);
      public event OnLayerPartNumberChanged LayerPartNumberChanged;

      /// <summary>
      /// Carries every option from the generation panel in one call. The two floats are parsed from
      /// the text boxes when the Generate button is clicked.
      /// </summary>
      public delegate void OnBtnGenerateGlassClicked(Color GlassColor,
                                                               bool SaveAsPolyline,
                                                               bool WithOriginLines,
                                                               bool HideSpacer,
                                                               bool HideBox,
                                                               bool HideCaming,
                                                               bool HideCamingID,
                                                               bool RemoveHangingPairs,
                                                               float RemoveHangingTolerance,
                                                               bool RemovePairsCrossingOrigin,
                                                               float MinimumPairLength);
      public event OnBtnGenerateGlassClicked BtnGenerateGlassClicked;

      public delegate void OnBtnGenerateGlassCancelClicked();
      public event OnBtnGenerateGlassCancelClicked BtnGenerateGlassCancelClicked;

      /// <summary>
      /// The host reacts to model changes through this event. A true argument is passed after
      /// structural changes such as added, removed or moved layers and pieces. False is passed
      /// after renames and bevel flag changes, which already updated this control's own grid.
      /// </summary>
      public delegate void OnGlassModifiedRefresh(bool ReloadSGGlassLayer);
      public event OnGlassModifiedRefresh GlassModifiedRefresh;

      /// <summary>
      /// Written to the prime container of every non-empty layer during Reload.
      /// </summary>
      public const int DEFAULT_SELECTIONORDER = 100;

      private IContainer components;
      private Button btn_GenerateGlass;

      private System.Windows.Forms.ColorDialog colorDialog1;
      private Button btn_GlassColor;
      private CheckBox cb_Polyline;
      private CheckBox cbHideBox;
      private CheckBox cbHideCaming;
      private Label lblHideLayers;
      private Panel pnlMain;
      private CheckBox cbHideSpacer;
      private CheckBox cbHideCamingID;
      private System.Windows.Forms.ImageList imageList1;
      private Button btn_Cancel;
      /// <summary>
      /// Shared model, renderer and data access. All three are copied from SGHelper in Initialize,
      /// and every other method uses them without checking for null.
      /// </summary>
      private AStainedGlass oSG;
      /// <summary>
      /// Holds one PropControl per layer tab, in SGList order. It is replaced on each Reload, and
      /// OnImageSelected and SGHelper.HighlightImage search it.
      /// </summary>
      private ArrayList oPropControls;
      private DorroTo.RenderControl.RenderControl oRD;
      /// <summary>
      /// Stored by Reload(bool) so that the parameterless Reload can rebuild with the same setting.
      /// </summary>
      private bool bGlassAlreadyDrawn;
      /// <summary>
      /// False while Reload rebuilds and programmatically selects tabs. OnACTITabSelect ignores the
      /// Selected events raised during that time.
      /// </summary>
      private bool bCanAddTab;
      /// <summary>
      /// Set to false right before OnImageSelected selects a grid entry, so the next OnPropSelected
      /// skips highlighting once. It starts false, so the very first property selection also skips
      /// highlighting.
      /// </summary>
      private bool bValid;
      private IDataAccess oDA;
      /// <summary>
      /// The tab index seen before the latest tab change. OnACTITabSelect compares it with
      /// m_iExploreTab to detect when the user leaves the Explore tab.
      /// </summary>
      private int iLastSelectedIndex;
      private ArrayList alBevelWidthList;
      /// <summary>
      /// Pieces whose part number was not found in the glass catalog. CheckPartNumbers adds to it,
      /// and part assignment or piece removal take entries out. Initialize is the only place it is
      /// recreated.
      /// </summary>
      public ArrayList alInvalidPieces;
      public SGHelper.Unit eAreaUnit;
      private GroupBox gbxOptions;
      private CheckBox chkRemoveHanging;
      private CheckBox cb_Original;
      private Label lblHangingTol;
      private TextBox txtHangingTol;
      private ToolTip ttpDescription;
      /// <summary>
      /// Index of the Explore Layers tab, which is the last tab. It is set only when at least one
      /// layer exists, otherwise it keeps its earlier value (0 at first).
      /// </summary>
      private int m_iExploreTab;
      private TextBox txtOriginCrossingLength;
      private CheckBox chkOriginCrossing;
      private Label lblOriginCrossingLength;
      private TabControl tcGlassLayers;
      /// <summary>
      /// Default values put back into the two tolerance text boxes by Reload and by the Validating
      /// handlers when the input does not parse.
      /// </summary>
      private const string DEFAULT_REMOVE_HANGING_TOLERANCE = ".1";
      private const string DEFAULT_ORIGIN_CROSSING_LENGTH = ".2";

      public SGGlassLayer()
      {
         // Required for Windows Form Designer support
         //
         this.InitializeComponent();
         // Reset again in Initialize. Until then, OnACTITabSelect compares against tab 0.
         this.iLastSelectedIndex = 0;
      }

      /// <summary> 
      /// Clean up any resources being used.
      /// </summary>
      protected override void Dispose(bool disposing)
      {
         // The components container holds only the image list and tooltip. Child controls are
         // disposed by the base class.
         if (disposing && (components != null))
         {
            components.Dispose();
         }
         base.Dispose( disposing );
      }

      #region Component Designer generated code
      /// <summary> 
      /// Required method for Designer support - do not modify 
      /// the contents of this method with the code editor.
      /// </summary>
      private void InitializeComponent()
      {
         this.components = new System.ComponentModel.Container();
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGGlassLayer));
         this.pnlMain = new System.Windows.Forms.Panel();
         this.gbxOptions = new System.Windows.Forms.GroupBox();
         this.lblOriginCrossingLength = new System.Windows.Forms.Label();
         this.txtOriginCrossingLength = new System.Windows.Forms.TextBox();
         this.chkOriginCrossing = new System.Windows.Forms.CheckBox();
         this.lblHangingTol = new System.Windows.Forms.Label();
         this.txtHangingTol = new System.Windows.Forms.TextBox();
         this.cb_Polyline = new System.Windows.Forms.CheckBox();
         this.chkRemoveHanging = new System.Windows.Forms.CheckBox();
         this.cbHideCamingID = new System.Windows.Forms.CheckBox();
         this.cb_Original = new System.Windows.Forms.CheckBox();
         this.cbHideBox = new System.Windows.Forms.CheckBox();
         this.lblHideLayers = new System.Windows.Forms.Label();
         this.cbHideSpacer = new System.Windows.Forms.CheckBox();
         this.cbHideCaming = new System.Windows.Forms.CheckBox();
         this.btn_Cancel = new System.Windows.Forms.Button();
         this.btn_GenerateGlass = new System.Windows.Forms.Button();
         this.btn_GlassColor = new System.Windows.Forms.Button();
         this.tcGlassLayers = new System.Windows.Forms.TabControl();
         this.colorDialog1 = new System.Windows.Forms.ColorDialog();
         this.imageList1 = new System.Windows.Forms.ImageList(this.components);
         this.ttpDescription = new System.Windows.Forms.ToolTip(this.components);
         this.pnlMain.SuspendLayout();
         this.gbxOptions.SuspendLayout();
         this.SuspendLayout();
         // 
         // pnlMain
         // 
         this.pnlMain.Controls.Add(this.gbxOptions);
         this.pnlMain.Controls.Add(this.btn_Cancel);
         this.pnlMain.Controls.Add(this.btn_GenerateGlass);
         this.pnlMain.Controls.Add(this.btn_GlassColor);
         resources.ApplyResources(this.pnlMain, "pnlMain");
         this.pnlMain.Name = "pnlMain";
         // 
         // gbxOptions
         // 
         resources.ApplyResources(this.gbxOptions, "gbxOptions");
         this.gbxOptions.Controls.Add(this.lblOriginCrossingLength);
         this.gbxOptions.Controls.Add(this.txtOriginCrossingLength);
         this.gbxOptions.Controls.Add(this.chkOriginCrossing);
         this.gbxOptions.Controls.Add(this.lblHangingTol);
         this.gbxOptions.Controls.Add(this.txtHangingTol);
         this.gbxOptions.Controls.Add(this.cb_Polyline);
         this.gbxOptions.Controls.Add(this.chkRemoveHanging);
         this.gbxOptions.Controls.Add(this.cbHideCamingID);
         this.gbxOptions.Controls.Add(this.cb_Original);
         this.gbxOptions.Controls.Add(this.cbHideBox);
         this.gbxOptions.Controls.Add(this.lblHideLayers);
         this.gbxOptions.Controls.Add(this.cbHideSpacer);
         this.gbxOptions.Controls.Add(this.cbHideCaming);
         this.gbxOptions.Name = "gbxOptions";
         this.gbxOptions.TabStop = false;
         // 
         // lblOriginCrossingLength
         // 
         resources.ApplyResources(this.lblOriginCrossingLength, "lblOriginCrossingLength");
         this.lblOriginCrossingLength.Name = "lblOriginCrossingLength";
         // 
         // txtOriginCrossingLength
         // 
         resources.ApplyResources(this.txtOriginCrossingLength, "txtOriginCrossingLength");
         this.txtOriginCrossingLength.Name = "txtOriginCrossingLength";
         this.ttpDescription.SetToolTip(this.txtOriginCrossingLength, resources.GetString("txtOriginCrossingLength.ToolTip"));
         this.txtOriginCrossingLength.Validating += new System.ComponentModel.CancelEventHandler(txtOriginCrossingLength_Validating);
         // 
         // chkOriginCrossing
         // 
         this.chkOriginCrossing.Checked = true;
         this.chkOriginCrossing.CheckState = System.Windows.Forms.CheckState.Checked;
         resources.ApplyResources(this.chkOriginCrossing, "chkOriginCrossing");
         this.chkOriginCrossing.Name = "chkOriginCrossing";
         this.ttpDescription.SetToolTip(this.chkOriginCrossing, resources.GetString("chkOriginCrossing.ToolTip"));
         this.chkOriginCrossing.CheckedChanged += new System.EventHandler(this.chkOriginCrossing_CheckedChanged);
         // 
         // lblHangingTol
         // 
         resources.ApplyResources(this.lblHangingTol, "lblHangingTol");
         this.lblHangingTol.Name = "lblHangingTol";
         // 
         // txtHangingTol
         // 
         resources.ApplyResources(this.txtHangingTol, "txtHangingTol");
         this.txtHangingTol.Name = "txtHangingTol";
         this.ttpDescription.SetToolTip(this.txtHangingTol, resources.GetString("txtHangingTol.ToolTip"));
         this.txtHangingTol.Validating += new System.ComponentModel.CancelEventHandler(txtHangingTol_Validating);
         // 
         // cb_Polyline
         // 
         this.cb_Polyline.Checked = true;
         this.cb_Polyline.CheckState = System.Windows.Forms.CheckState.Checked;
         resources.ApplyResources(this.cb_Polyline, "cb_Polyline");
         this.cb_Polyline.Name = "cb_Polyline";
         this.cb_Polyline.CheckedChanged += new System.EventHandler(this.cb_Polyline_CheckedChanged);
         // 
         // chkRemoveHanging
         // 
         this.chkRemoveHanging.Checked = true;
         this.chkRemoveHanging.CheckState = System.Windows.Forms.CheckState.Checked;
         resources.ApplyResources(this.chkRemoveHanging, "chkRemoveHanging");
         this.chkRemoveHanging.Name = "chkRemoveHanging";
         this.ttpDescription.SetToolTip(this.chkRemoveHanging, resources.GetString("chkRemoveHanging.ToolTip"));
         this.chkRemoveHanging.CheckedChanged += new System.EventHandler(this.chkRemoveHanging_CheckedChanged);
         // 
         // cbHideCamingID
         // 
         resources.ApplyResources(this.cbHideCamingID, "cbHideCamingID");
         this.cbHideCamingID.Name = "cbHideCamingID";
         // 
         // cb_Original
         // 
         resources.ApplyResources(this.cb_Original, "cb_Original");
         this.cb_Original.Name = "cb_Original";
         // 
         // cbHideBox
         // 
         resources.ApplyResources(this.cbHideBox, "cbHideBox");
         this.cbHideBox.Name = "cbHideBox";
         // 
         // lblHideLayers
         // 
         resources.ApplyResources(this.lblHideLayers, "lblHideLayers");
         this.lblHideLayers.Name = "lblHideLayers";
         // 
         // cbHideSpacer
         // 
         resources.ApplyResources(this.cbHideSpacer, "cbHideSpacer");
         this.cbHideSpacer.Name = "cbHideSpacer";
         // 
         // cbHideCaming
         // 
         resources.ApplyResources(this.cbHideCaming, "cbHideCaming");
         this.cbHideCaming.Name = "cbHideCaming";
         this.cbHideCaming.CheckedChanged += new System.EventHandler(this.cbHideCaming_CheckedChanged);
         // 
         // btn_Cancel
         // 
         resources.ApplyResources(this.btn_Cancel, "btn_Cancel");
         this.btn_Cancel.Name = "btn_Cancel";
         this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
         // 
         // btn_GenerateGlass
         // 
         resources.ApplyResources(this.btn_GenerateGlass, "btn_GenerateGlass");
         this.btn_GenerateGlass.Name = "btn_GenerateGlass";
         this.btn_GenerateGlass.Click += new System.EventHandler(this.btn_GenerateGlass_Click);
         // 
         // btn_GlassColor
         // 
         this.btn_GlassColor.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
         resources.ApplyResources(this.btn_GlassColor, "btn_GlassColor");
         this.btn_GlassColor.Name = "btn_GlassColor";
         this.btn_GlassColor.UseVisualStyleBackColor = false;
         this.btn_GlassColor.Click += new System.EventHandler(this.btn_GlasColor_Click);
         // 
         // tcGlassLayers
         // 
         resources.ApplyResources(this.tcGlassLayers, "tcGlassLayers");
         this.tcGlassLayers.Name = "tcGlassLayers";
         this.tcGlassLayers.SelectedIndex = 0;
         this.tcGlassLayers.Selected += new System.Windows.Forms.TabControlEventHandler(this.OnACTITabSelect);
         // 
         // colorDialog1
         // 
         this.colorDialog1.Color = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
         // 
         // imageList1
         // 
         this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
         this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
         this.imageList1.Images.SetKeyName(0, "");
         this.imageList1.Images.SetKeyName(1, "");
         this.imageList1.Images.SetKeyName(2, "");
         this.imageList1.Images.SetKeyName(3, "");
         this.imageList1.Images.SetKeyName(4, "");
         this.imageList1.Images.SetKeyName(5, "");
         this.imageList1.Images.SetKeyName(6, "");
         this.imageList1.Images.SetKeyName(7, "");
         this.imageList1.Images.SetKeyName(8, "");
         this.imageList1.Images.SetKeyName(9, "");
         this.imageList1.Images.SetKeyName(10, "");
         this.imageList1.Images.SetKeyName(11, "");
         // 
         // SGGlassLayer
         // 
         resources.ApplyResources(this, "$this");
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.Controls.Add(this.pnlMain);
         this.Controls.Add(this.tcGlassLayers);
         this.Name = "SGGlassLayer";
         this.pnlMain.ResumeLayout(false);
         this.gbxOptions.ResumeLayout(false);
         this.gbxOptions.PerformLayout();
         this.ResumeLayout(false);
      }
      #endregion

      // --------------------------------------------------
      public System.Collections.ArrayList Items
      {
         // The PropControl list built by the latest Reload. It is null before the first Reload.
         get { return oPropControls; }
      }
      public System.Windows.Forms.TabControl Panel
      {
         get { return tcGlassLayers; }
      }

      // --------------------------------------------------
      public void Initialize(bool GlassAlreadyDrawn)
      {
         // Initialize must run before any other public method, because these three references come
         // only from SGHelper.
         oSG = SGHelper.oSG;
         oRD = SGHelper.oRD;
         oDA = SGHelper.oDA;
         alInvalidPieces = new ArrayList();
         iLastSelectedIndex = 0;
         // The unit is used by Reload to format the Area and Box Area values. Square inches are
         // passed as the fallback argument.
         eAreaUnit = SGHelper.GetDisplayUnit(this, SGHelper.Unit.SqIn);

         // Loaded once per Initialize. Every bevelable piece shares this list as its Bevel Width
         // drop-down choices.
         alBevelWidthList = oDA.GetSGBevelWidthList();

         Reload(GlassAlreadyDrawn);
      }

      // --------------------------------------------------
      public void Reload()
      {
         // Rebuilds with the flag stored by the last Reload(bool) call. Handlers use this after
         // they change the model.
         Reload(this.bGlassAlreadyDrawn);
      }

      // --------------------------------------------------
      public void Reload(bool GlassAlreadyDrawn)
      {
         UpdateStatus("Loading Glass tab ...");

         // Turned off until the end of this method, so the programmatic tab selections below do
         // not run the new-layer or Explore-exit logic in OnACTITabSelect.
         bCanAddTab = false;

         this.bGlassAlreadyDrawn = GlassAlreadyDrawn;

         // Everything is rebuilt from oSG.SGList. Any grid state, such as expanded categories, is
         // lost.
         tcGlassLayers.TabPages.Clear();
         pnlMain.Visible = true;
         cbHideBox.Text = SGHelper.sBoxChannel;

         // When the app config exports polylines as lines and arcs, the polyline option is forced
         // off and locked. Unchecking it fires cb_Polyline_CheckedChanged, which re-enables the
         // origin-lines box.
         if (SGHelper.oAppConfig.ExportPolylineAsLineArcs)
         {
            cb_Polyline.Checked = false;
            cb_Polyline.Enabled = false;
	    }

         // The hanging-pair and origin-crossing options go back to their defaults on every
         // rebuild.
         chkRemoveHanging.Checked = true;
         txtHangingTol.Text = DEFAULT_REMOVE_HANGING_TOLERANCE;
         chkOriginCrossing.Checked = true;
         txtOriginCrossingLength.Text = DEFAULT_ORIGIN_CROSSING_LENGTH;

         oPropControls = new ArrayList();
         // Matches "connected" anywhere in a piece name, ignoring case. Matching pieces get only a
         // single "Click here" entry instead of the full attribute set.
         Regex regex_connected = new Regex(@"CONNECTED", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);

         // The generation options panel stays visible only while the model has no layers, that is,
         // before glass has been generated.
         if (oSG.SGList.Count > 0)
         {
            pnlMain.Visible = false;
         }

         // The layer tabs are added in SGList order, so tab index i is layer i. The "Remove this
         // layer" item and OnImageSelected both depend on this.
         for (int i = 0; i < oSG.SGList.Count; i++)
         {
            PropControl propControl = new PropControl();
            propControl.GoToNextControlOnEnter = true;
            propControl.BackColor = SystemColors.HotTrack;
            propControl.Dock = DockStyle.Fill;
            propControl.Location = new System.Drawing.Point(0, 48);
            propControl.Size = new Size(440, 256);
            propControl.Name = "propControl" + i.ToString();
            propControl.TabIndex = i;
            propControl.PropertyChanged += new PropControl.OnPropertyChangeHandler(OnPropChanged);
            propControl.PropertySelected += new PropControl.OnPropertyChangeHandler(OnPropSelected);
            propControl.ButtonClick += new PropControl.OnPropControlButtonClick(OnButtonClick);
            oPropControls.Add(propControl);

            TabPage tabPage = new TabPage();
            tabPage.Name = "tabPage" + i.ToString();
            // OnImageSelected finds a layer's tab by comparing this text with the layer name, and
            // GroupDragGlass reads the layer back from the Tag.
            tabPage.Text = ((SGLayer)(oSG.SGList[i])).Name;
            tabPage.Tag = oSG.SGList[i];
            tabPage.Controls.Add(propControl);
            tcGlassLayers.TabPages.Add(tabPage);

            SGLayer oSGLayer = (SGLayer)oSG.SGList[i];

            // The layer category is always the first category of the grid. The "to all" rename
            // loop in OnPropChanged depends on this when it starts at index 1.
            Guid guid = propControl.AddCategory(oSGLayer.Name);
            PropAttributeItem propItem = new PropAttributeItem("Layer Name", oSGLayer.Name);
            propItem.Type = PropAttributeType.EditText;
            // The order of Values is fixed by the "Layer Name" handler: [0] layer, [1] tab page,
            // [2] the category just added, [3] the grid. Indexes 2 and 3 are appended after
            // AddCategoryAttribute, because only then does the category exist to be read.
            propItem.Values.Add(oSGLayer);
            propItem.Values.Add(tabPage);
            propControl.AddCategoryAttribute(guid, ref propItem);
            propItem.Values.Add(propControl.Categories[propControl.Categories.Count - 1]);
            propItem.Values.Add(propControl);

            // Only layers with pieces get a layer-wide part number entry. Its Values[0] is the
            // layer name that the "Layer Part Number" button handler reads.
            if (oSGLayer.Pieces.Count > 0)
            {
               oSGLayer.PC.SelectionOrder = DEFAULT_SELECTIONORDER;
               PropAttributeItem propPartNumberItem = new PropAttributeItem("Layer Part Number", SGHelper.CheckGlassPartNumber(oSGLayer.Name));
               propPartNumberItem.Values.Add(oSGLayer.Name);
               propPartNumberItem.Type = PropAttributeType.PictureList;
               propControl.AddCategoryAttribute(guid, ref propPartNumberItem);
            }

            Regex regex_not = new Regex(@"not", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
            Regex regex_connect = new Regex(@"connected", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);

            // The remove entry is added unless the name contains both "not" and "connected",
            // ignoring case. For example, "Not Connected Glass" gets no entry, while "Connected
            // Glass" does. Its Tag holds i, the layer's index in SGList and its tab index.
            if (!regex_not.IsMatch(oSGLayer.Name) || !regex_connect.IsMatch(oSGLayer.Name))
            {
               PropAttributeItem removePropItem = new PropAttributeItem("Remove this layer", oSGLayer.Pieces.Count.ToString() + " pieces");
               removePropItem.Type = PropAttributeType.PictureList;
               removePropItem.Values.Add(oSGLayer);
               removePropItem.Tag = i;
               propControl.AddCategoryAttribute(guid, ref removePropItem);
            }

            // Pieces are walked from last to first, so the piece categories appear in reverse
            // piece order below the layer category. Each category's Tag holds its piece, which
            // keeps lookups correct regardless of position.
            for (int j = oSGLayer.Pieces.Count - 1; j >= 0; j--)
            {
               SGPiece oSGPiece = ((SGPiece)((SGLayer)oSG.SGList[i]).Pieces[j]);
               Guid oPieceGuid = propControl.AddCategory(oSGPiece.Name);
               ((PropCategoryItem)(propControl.Categories[propControl.Categories.Count - 1])).Tag = oSGPiece;


               if (regex_connected.IsMatch(oSGPiece.Name))
               {
                  PropAttributeItem foundPieceItem = new PropAttributeItem("Click here", oSGPiece.Name);
                  propControl.AddCategoryAttribute(oPieceGuid, ref foundPieceItem);
               }
               else
               {
                  // Select Part
                  PropAttributeItem partNumberPropItem = new PropAttributeItem("Select Part", "");
                  partNumberPropItem.Type = PropAttributeType.PictureList;
                  partNumberPropItem.Values.Add(oSGPiece);
                  propControl.AddCategoryAttribute((oPieceGuid), ref partNumberPropItem);

                  // Name
                  PropAttributeItem nameProptem = new PropAttributeItem("Name", oSGPiece.Name);
                  // The attribute ID is set to the piece ID. The Values order [0] piece, [1] grid,
                  // [2] this piece's category is what the "Name" case in OnPropChanged reads.
                  nameProptem.ID = oSGPiece.ID;
                  propControl.AddCategoryAttribute((oPieceGuid), ref nameProptem);

                  nameProptem.Type = PropAttributeType.EditText;
                  nameProptem.Values.Add(oSGPiece);
                  nameProptem.Values.Add(propControl);
                  nameProptem.Values.Add(propControl.Categories[propControl.Categories.Count - 1]);

                  // Part Number
                  PropAttributeItem numberProptem = new PropAttributeItem("Part Number", oSGPiece.PartNumber);
                  propControl.AddCategoryAttribute((oPieceGuid), ref numberProptem);

                  // Description
                  PropAttributeItem descProptem = new PropAttributeItem("Description", oSGPiece.Description);
                  propControl.AddCategoryAttribute((oPieceGuid), ref descProptem);

                  // Bevelable pieces get a drop-down filled from the shared bevel width list, with
                  // the piece in Tag. Other pieces get a fixed read-only "No".
                  if (oSGPiece.CanBevel)
                  {
                     PropAttributeItem bevelPropItem = new PropAttributeItem("Bevel Width", oSGPiece.BevelWidth);
                     bevelPropItem.Tag = oSGPiece;
                     bevelPropItem.Type = PropAttributeType.DropDown;
                     bevelPropItem.Values.Clear();
                     foreach (string sItem in alBevelWidthList)
                     {
                        bevelPropItem.Values.Add(sItem);
                     }

                     propControl.AddCategoryAttribute((oPieceGuid), ref bevelPropItem);
                  }
                  else
                  {
                     PropAttributeItem bevPropItem = new PropAttributeItem("With Bevel", "No");
                     propControl.AddCategoryAttribute((oPieceGuid), ref bevPropItem);
                  }

                  if (oSGPiece.HasGrain)
                  {
                     PropAttributeItem grainPropItem = new PropAttributeItem("Grain Direction", oSGPiece.GrainDirection.ToString() + "°");
                     grainPropItem.Type = PropAttributeType.DropDownImage;
                     // Picks one of the twelve grain icons in 15-degree steps over a half turn.
                     // For example, 45° gives 45/15 = 3, 170° gives 11.33, which truncates to 11,
                     // and 190° gives 10/15, which truncates to 0.
                     grainPropItem.ImageListIcon.Images.Add(imageList1.Images[(int)((oSGPiece.GrainDirection % 180.0) / 15.0)]);
                     grainPropItem.Tag = new DropDownImageItem(oSGPiece.GrainDirection.ToString() + "°", 0);
                     grainPropItem.Locked = true;
                     propControl.AddCategoryAttribute((oPieceGuid), ref grainPropItem);
                  }
                  else
                  {
                     PropAttributeItem grainPropItem = new PropAttributeItem("Has Grain", "No");
                     propControl.AddCategoryAttribute((oPieceGuid), ref grainPropItem);
                  }

                  // Both areas are formatted in the unit chosen in Initialize.
                  PropAttributeItem oArea = new PropAttributeItem("Area", SGHelper.Text(oSGPiece.Area, eAreaUnit));
                  propControl.AddCategoryAttribute((oPieceGuid), ref oArea);

                  PropAttributeItem boxArea = new PropAttributeItem("Box Area", SGHelper.Text(oSGPiece.BoxArea, eAreaUnit));
                  propControl.AddCategoryAttribute((oPieceGuid), ref boxArea);
               }
            }
         }

         // The Explore Layers tab is added only when layers exist, and its index is recorded. With
         // three layers, tabs 0–2 are layers and m_iExploreTab is 3.
         if (oSG.SGList.Count > 0)
         {
            SGExploreGlassLayers oSGExploreGlassLayers = new SGExploreGlassLayers();
            oSGExploreGlassLayers.Dock = DockStyle.Fill;
            oSGExploreGlassLayers.Location = new System.Drawing.Point(0, 48);
            oSGExploreGlassLayers.Size = new Size(440, 256);
            oSGExploreGlassLayers.Name = "ExploreGlassLayers";
            // Changes made in the explorer are passed on to the host as GlassModifiedRefresh(true)
            // through OnGlassModified.
            oSGExploreGlassLayers.GlassModified += new SGExploreGlassLayers.OnGlassModified(OnGlassModified);
            oSGExploreGlassLayers.Init(this.oSG);

            TabPage tabPage = new TabPage();
            tabPage.Name = "tabPage" + 1;
            tabPage.Text = "Explore Layers";
            tabPage.Controls.Add(oSGExploreGlassLayers);
            tcGlassLayers.TabPages.Add(tabPage);

            this.m_iExploreTab = tcGlassLayers.TabPages.Count - 1;
         }

         // Selects every tab from last to first, so each page is shown once and the loop ends on
         // the first tab. Because bCanAddTab is still false, OnACTITabSelect ignores these
         // selections.
         for (int i = tcGlassLayers.TabPages.Count - 1; i >= 0; i--)
         {
            tcGlassLayers.SelectedIndex = i;
         }

         tcGlassLayers.Refresh();

         bCanAddTab = true;

         UpdateStatus("");
      }

      // --------------------------------------------------
      public void SetPartNumber(string sLayerName, SGPiece oSelectedItem)
      {
         // The same status text is shown again after the Reload below, because Reload clears the
         // status when it finishes.
         string sMessage = "Assigning " + oSelectedItem.PartNumber + " to layer " + sLayerName + " ...";
         UpdateStatus(sMessage);

         foreach (SGLayer oSGLayer in oSG.SGList)
         {
            // Only the first layer whose name matches exactly, including case, is updated.
            if (oSGLayer.Name.Equals(sLayerName))
            {
               foreach (SGPiece oSGPiece in oSGLayer.Pieces)
               {
                  // Every piece in the layer takes the catalog piece's description, grain,
                  // difficulty, bevel, image, part number, thickness, name, color and texture.
                  // GlassType and IsBeveled are not copied here.
                  oSGPiece.Description = oSelectedItem.Description;
                  oSGPiece.GrainDirection = oSelectedItem.GrainDirection;
                  oSGPiece.Difficulty = oSelectedItem.Difficulty;
                  oSGPiece.CanBevel = oSelectedItem.CanBevel;
                  oSGPiece.HasGrain = oSelectedItem.HasGrain;
                  oSGPiece.Image = oSelectedItem.Image;
                  oSGPiece.PartNumber = oSelectedItem.PartNumber;
                  oSGPiece.Thickness = oSelectedItem.Thickness;
                  oSGPiece.PartName = oSelectedItem.PartName;
                  oSGPiece.Color = oSelectedItem.Color;
                  oSGPiece.Texture = oSelectedItem.Texture;

                  // Removes every invalid entry that now has the assigned part number. The i--
                  // after RemoveAt keeps the next element from being skipped when entries shift
                  // down. This pass repeats once per piece, and later passes find nothing left.
                  for (int i = 0; i < alInvalidPieces.Count; i++)
                  {
                     if (((SGPiece)alInvalidPieces[i]).PartNumber.Equals(oSelectedItem.PartNumber))
                     {
                        alInvalidPieces.RemoveAt(i--);
                     }
                  }
               }
               break;
            }
         }

         Reload();
         UpdateStatus(sMessage);
         // The model and grid are refreshed first, and then SGHelper records the layer-level part
         // number.
         SGHelper.SetGlassLayerPartNumber(sLayerName, oSelectedItem.PartNumber);
         UpdateStatus("");
      }

      // --------------------------------------------------
      public ArrayList CheckPartNumbers()
      {
         // Check to see if any glass pieces has been assigned a part number
         bool bPartNumberAssigned = false;
         // The first pass only looks for any assigned part number and stops at the first one. If
         // none is found, the catalog is never loaded and the current invalid list is returned
         // unchanged.
         foreach (SGLayer oSGLayer in oSG.SGList)
         {
            foreach (SGPiece oSGPiece in oSGLayer.Pieces)
            {
               if (oSGPiece.PartNumber.Length > 0)
               {
                  bPartNumberAssigned = true;
                  break;
               }
            }

            if (bPartNumberAssigned)
            {
               break;
            }
         }

         // If a part number has been assigned to something, we check for it in the glass database
         // if it doesn't exist, we put it in an invalid collection
         if (bPartNumberAssigned)
         {
            UpdateStatus("Checking glass types ...");
            Cursor.Current = Cursors.WaitCursor;

            // Each piece is compared with the catalog by exact part number. The first match copies
            // the catalog's description, type, grain, bevel flags, image, name, thickness, color
            // and texture onto the piece.
            ArrayList alStainedGlassList = oDA.GetStainedGlassList();
            
            foreach (SGLayer oSGLayer in oSG.SGList)
            {
               foreach (SGPiece oSGPiece in oSGLayer.Pieces)
               {
                  bool bExist = false;
                  foreach (SGPiece oSGPieceList in alStainedGlassList)
                  {
                     // A piece with no part number counts as existing, but this test sits inside
                     // the catalog loop. With an empty catalog list, every piece, blank or not,
                     // goes to the invalid list.
                     if (oSGPiece.PartNumber == null || oSGPiece.PartNumber.Length <= 0)
                     {
                        bExist = true;
                     }
                     else if (oSGPiece.PartNumber.Equals(oSGPieceList.PartNumber))
                     {
                        bExist = true;
                        oSGPiece.Description = oSGPieceList.Description;
                        oSGPiece.GlassType = oSGPieceList.GlassType;
                        oSGPiece.GrainDirection = oSGPieceList.GrainDirection;
                        oSGPiece.Difficulty = oSGPieceList.Difficulty;
                        oSGPiece.CanBevel = oSGPieceList.CanBevel;
                        oSGPiece.HasGrain = oSGPieceList.HasGrain;
                        oSGPiece.Image = oSGPieceList.Image;
                        oSGPiece.IsBeveled = oSGPieceList.IsBeveled;
                        oSGPiece.PartName = oSGPieceList.PartName;
                        oSGPiece.Thickness = oSGPieceList.Thickness;
                        oSGPiece.Color = oSGPieceList.Color;
                        oSGPiece.Texture = oSGPieceList.Texture;
                        break;
                     }
                  }
                  // Entries are added without checking what is already in the list, so calling
                  // this again adds the same unknown pieces again.
                  if (!bExist)
                  {
                     this.alInvalidPieces.Add(oSGPiece);
                  }
               }
            }

            UpdateStatus("");
            Cursor.Current = Cursors.Default;
         }

         return this.alInvalidPieces;
      }

      // --------------------------------------------------
      public bool OnImageSelected()
      {
         // Uses the image currently selected in the renderer.
         return OnImageSelected(oRD.SelectedImageID);
      }

      // --------------------------------------------------
      public bool OnImageSelected(Guid oSelectedID)
      {
         // Holding Ctrl leaves the grid alone and returns false. Nothing is selected while the
         // Explore tab is shown either.
         if ((ModifierKeys & Keys.Control) != 0)
         {
            return false;
         }

         if (tcGlassLayers.SelectedIndex == this.m_iExploreTab)
         {
            return false;
         }

         bool bFound = false;
         string spiecename = "";
         string lname = "";

         // First finds the piece by ID and remembers its name and its layer's name. The tab is
         // then matched by that layer name, so two layers with the same name resolve to the first
         // tab.
         foreach (SGLayer oSGLayer in oSG.SGList)
         {
            foreach (SGPiece oSGPiece in oSGLayer.Pieces)
            {
               if (oSelectedID == oSGPiece.ID)
               {
                  spiecename = oSGPiece.Name;
                  bFound = true;
                  break;
               }
            }

            if (bFound)
            {
               lname = oSGLayer.Name;
               break;
            }
         }

         if (bFound)
         {
            bFound = false;
            for (int i = 0; i < tcGlassLayers.TabPages.Count; i++)
            {
               if (tcGlassLayers.TabPages[i].Text.Equals(lname))
               {
                  tcGlassLayers.SelectedIndex = i;

                  // Searches the grids for a category whose "Name" entry equals the piece name.
                  // Connected pieces have no "Name" entry, so they are never found and the method
                  // returns false.
                  foreach (PropControl propControl in this.oPropControls)
                  {
                     foreach (PropCategoryItem propCategory in propControl.Categories)
                     {
                        Guid selectGuid = Guid.Empty;

                        foreach (PropAttributeItem propAttribute in propCategory.AttributePropItems)
                        {
                           if (propAttribute.Label.Equals("Select Part"))
                           {
                              // Remembered so that the grid selects the Select Part row of the
                              // same category, which comes before Name.
                              selectGuid = propAttribute.ID;
                           }

                           if (propAttribute.Label.Equals("Name") && propAttribute.Attribute.Equals(spiecename))
                           {
                              // Suppresses the highlight that OnPropSelected would otherwise run
                              // for this programmatic selection. The image is already selected in
                              // the renderer.
                              this.bValid = false;
                              propControl.SelectControl(selectGuid);
                              bFound = true;
                              break;
                           }
                        }
                        if (bFound)
                        {
                           propCategory.Expanded = true;
                           break;
                        }
                     }
                     if (bFound)
                     {
                        break;
                     }
                  }
                  break;
               }
            }
         }
         return bFound;
      }

      // --------------------------------------------------
      // Check for exploded groups and drag it out to its 
      // own layer.
      public void GroupDragGlass()
      {
         Cursor.Current = Cursors.WaitCursor;
         // Stored so the next tab change can tell whether the user is leaving the Explore tab.
         this.iLastSelectedIndex = this.tcGlassLayers.SelectedIndex;
         // Layer names containing any of these words, ignoring case, are left where they are.
         // Every other hot layer in the renderer is moved.
         Regex regex_unlist_text = new Regex(@"text", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
         Regex regex_unlist_backer = new Regex(@"backer", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
         Regex regex_unlist_spacer = new Regex(@"spacer", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
         Regex regex_unlist_box = new Regex(@"box", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
         Regex regex_unlist_channel = new Regex(@"channel", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
         Regex regex_unlist_caming = new Regex(@"caming", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
         Regex regex_unlist_cluster = new Regex(@"cluster", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);

         // Remove and put these layers in a temporary collection
         SGLayer oSGCurrentLayer = (SGLayer)tcGlassLayers.TabPages[tcGlassLayers.SelectedIndex].Tag;
         // The Explore tab has no Tag, so from there the move is skipped, and only the sort and
         // refresh below run.
         PrimeContainer pcCurrentLayer = oSGCurrentLayer != null ? oSGCurrentLayer.PC : null;
         if (pcCurrentLayer != null)
         {
            ArrayList alDraggedPrimes = new ArrayList();
            foreach (LayerContainer oLayer in SGHelper.oRD.HotLCList)
            {
               // Skip text, backer, spacer, channel, box, caming and cluster layers
               if (!regex_unlist_text.IsMatch(oLayer.sLayerName) &&
                   !regex_unlist_backer.IsMatch(oLayer.sLayerName) &&
                   !regex_unlist_spacer.IsMatch(oLayer.sLayerName) &&
                   !regex_unlist_channel.IsMatch(oLayer.sLayerName) &&
                   !regex_unlist_box.IsMatch(oLayer.sLayerName) &&
                   !regex_unlist_caming.IsMatch(oLayer.sLayerName) &&
                   !regex_unlist_cluster.IsMatch(oLayer.sLayerName))
               {
                  alDraggedPrimes.Add(oLayer);
                  // Each dragged layer is removed from every prime container that holds it,
                  // including the target. This happens before the add below, so a layer already in
                  // the target is not listed twice.
                  foreach (PrimeContainer pcLayer in SGHelper.oSG.PrimeContainers)
                  {
                     for (int j = 0; j < pcLayer.oLayers.Count; j++)
                     {
                        if (((LayerContainer)(pcLayer.oLayers[j])).oLayerID.Equals(oLayer.oLayerID))
                        {
                           pcLayer.oLayers.RemoveAt(j);
                           break;
                        }
                     }
                  }
               }
            }

            // Add here
            foreach (LayerContainer oLayer in alDraggedPrimes)
            {
               pcCurrentLayer.AddLayer(oLayer);
            }

            // Re-calculate the limits for the dragged out layers
            ArrayList alPrimeCheck = SGHelper.oSG.PrimeContainers;
            // The limits of every prime container are recomputed, because both the source and
            // target containers changed.
            PrimeHelper.RecalculateLimits(ref alPrimeCheck, false);

            // Remove the pieces from their layer and put it in its new layer
            foreach (LayerContainer oLayer in alDraggedPrimes)
            {
               // The glass piece with the same ID is taken from the first layer that has it and
               // added to the current layer. This keeps the SG model matching the prime
               // containers.
               foreach (SGLayer oSGLayer in SGHelper.oSG.SGList)
               {
                  SGPiece oSGPiece = (SGPiece)oSGLayer.RemovePiece(oLayer.oLayerID);
                  if (oSGPiece != null)
                  {
                     oSGCurrentLayer.AddPiece(oSGPiece);
                     break;
                  }
               }
            }
         }

         // Sorted and fully reloaded whether or not anything was moved.
         SGHelper.oSG.SortPrimeContainers();
         GlassModifiedRefresh(true);
         Cursor.Current = Cursors.Default;
      }

      // ==================================================
      // Private methods
      // ==================================================

      // --------------------------------------------------
      private void OnButtonClick(object sender, PropChangeEventArgs e)
      {
         // Attributes without Values carry no target object and are ignored.
         if (e.Attribute.Values.Count <= 0)
         {
            return;
         }

         this.iLastSelectedIndex = this.Panel.SelectedIndex;

         switch (e.Attribute.Label)
         {
            case "Layer Part Number":
               {
                  // Change layer part number
                  UpdateStatus("Loading glass types ...");
                  Cursor.Current = Cursors.WaitCursor;

                  // The user picks a catalog entry in a modal dialog. The wait cursor is cleared
                  // first so the dialog is not shown with it.
                  SGSelectPart oSelectStainedGlass = new SGSelectPart(SGHelper.oDA.GetStainedGlassList(), SGSelectPart.Type.StainedGlass);

                  UpdateStatus("");
                  Cursor.Current = Cursors.Default;

                  oSelectStainedGlass.ShowDialog();
                  if (oSelectStainedGlass.DialogResult == DialogResult.OK)
                  {
                     UpdateStatus("Updating modified glasses ...");
                     Cursor.Current = Cursors.WaitCursor;

                     // Values[0] holds the layer name set in Reload. SetPartNumber copies the
                     // catalog fields to all the layer's pieces and reloads. Then the host is
                     // notified, and the grid is rebuilt once more.
                     e.Attribute.Attribute = oSelectStainedGlass.SelectedPartNumber;
                     string sLayerName = (string)e.Attribute.Values[0];

                     SetPartNumber(sLayerName, (SGPiece)oSelectStainedGlass.SelectedPiece);
                     LayerPartNumberChanged(sLayerName);

                     Reload();

                     Cursor.Current = Cursors.Default;
                  }
               }
               break;
            case "Remove this layer":
               {
                  // Remove layer from list
                  Cursor.Current = Cursors.WaitCursor;

                  // The Tag holds the layer's SGList index, which is also its tab index. Only
                  // empty layers can be removed, and the message box explains the refusal
                  // otherwise.
                  int iSelectedTab = (int)e.Attribute.Tag;
                  SGLayer oSGLayer = (SGLayer)e.Attribute.Values[0];
                  if (oSGLayer.Pieces.Count > 0)
                  {
                     MessageBox.Show(DECResources.Strings.CannotRemoveLayerThisLayerIsNotEmpty);
                     return;
                  }
                  else
                  {
                     // The layer and its prime container, matched by the container ID, are both
                     // removed so the two lists stay in step.
                     SGHelper.oSG.SGList.RemoveAt((int)e.Attribute.Tag);

                     for (int j = 0; j < SGHelper.oSG.PrimeContainers.Count; j++)
                     {
                        if (((PrimeContainer)(SGHelper.oSG.PrimeContainers[j])).ID.Equals(oSGLayer.PC.ID))
                        {
                           SGHelper.oSG.PrimeContainers.RemoveAt(j);
                           break;
                        }
                     }

                     // Moves the selection to the previous tab before the host reloads. Removing
                     // tab 0 gives -1.
                     Panel.SelectedIndex = iSelectedTab - 1;
                     GlassModifiedRefresh(true);
                  }
                  Cursor.Current = Cursors.Default;
               }
               break;
            case "Remove this piece":
               {
                  // Values[0] holds the piece. Removal happens only after the user confirms.
                  SGPiece oSGPiece = (SGPiece)e.Attribute.Values[0];

                  if (!SGHelper.YesNoDialog((oSGPiece.Name + " will be deleted.\n" + "Continue?"), "Remove Glass Piece"))
                  {
                     return;
                  }

                  UpdateStatus("Removing glass ...");
                  // The piece is removed from the first layer holding it by ID. Any invalid-list
                  // entries with that ID are dropped too, with k-- so that no entry is skipped
                  // after a removal.
                  for (int i = 0; i < oSG.SGList.Count; i++)
                  {
                     SGLayer oSGLayer = (SGLayer)(oSG.SGList[i]);
                     bool bIsRemoved = false;
                     for (int j = 0; j < oSGLayer.Pieces.Count; j++)
                     {
                        SGPiece oTempSGPiece = (SGPiece)(oSGLayer.Pieces[j]);
                        Guid pieceGuid = oTempSGPiece.ID;

                        if (pieceGuid.Equals(oSGPiece.ID))
                        {
                           oSGLayer.Pieces.RemoveAt(j);
                           for (int k = 0; k < alInvalidPieces.Count; k++)
                           {
                              pieceGuid = ((SGPiece)alInvalidPieces[k]).ID;

                              if (pieceGuid.Equals(oTempSGPiece.ID))
                              {
                                 alInvalidPieces.RemoveAt(k--);
                              }
                           }
                           bIsRemoved = true;
                           break;
                        }
                     }
                     if (bIsRemoved)
                     {
                        break;
                     }
                  }


                  // Also deletes the render layer with the piece's ID from every prime container,
                  // so the drawing no longer shows it.
                  for (int i = 0; i < oSG.PrimeContainers.Count; i++)
                  {
                     PrimeContainer oPC = (PrimeContainer)oSG.PrimeContainers[i];

                     for (int j = 0; j < oPC.oLayers.Count; j++)
                     {
                        if (((LayerContainer)(oPC.oLayers[j])).oLayerID.Equals(oSGPiece.ID))
                        {
                           oPC.oLayers.RemoveAt(j);
                           break;
                        }
                     }
                  }
                  GlassModifiedRefresh(true);
                  Cursor.Current = Cursors.Default;
               }
               break;
            case "Select Part":
               {
                  // Loading the piece that is selected for modification
                  SGPiece oSelectedSGPiece = (SGPiece)e.Attribute.Values[0];

                  // Get the stained glass list and pass it to the SGSelectPart form
                  Cursor.Current = Cursors.WaitCursor;
                  UpdateStatus("Loading glass types ...");

                  ArrayList alStainedGlassList = oDA.GetStainedGlassList();

                  SGSelectPart oSelectStainedGlass = new SGSelectPart(alStainedGlassList, SGSelectPart.Type.StainedGlass);

                  UpdateStatus("");
                  Cursor.Current = Cursors.Default;

                  oSelectStainedGlass.ShowDialog();
                  if (oSelectStainedGlass.DialogResult == DialogResult.OK)
                  {
                     Cursor.Current = Cursors.WaitCursor;

                     SGPiece oNewSGPiece = (SGPiece)oSelectStainedGlass.SelectedPiece;

                     UpdateStatus("Assigning " + oNewSGPiece.PartNumber + " to selected glass ...");

                     // Replace glass type
                     oSelectedSGPiece.GlassType = oNewSGPiece.GlassType;

                     // Replace part name
                     oSelectedSGPiece.PartName = oNewSGPiece.PartName;

                     // Replace part number
                     oSelectedSGPiece.PartNumber = oNewSGPiece.PartNumber;

                     // Replace description
                     oSelectedSGPiece.Description = oNewSGPiece.Description;

                     // Replace grain
                     oSelectedSGPiece.GrainDirection = oNewSGPiece.GrainDirection;

                     // Replace diff
                     oSelectedSGPiece.Difficulty = oNewSGPiece.Difficulty;

                     // Replace bevel
                     oSelectedSGPiece.CanBevel = oNewSGPiece.CanBevel;

                     // Replace has grain
                     oSelectedSGPiece.HasGrain = oNewSGPiece.HasGrain;

                     // Replace image
                     oSelectedSGPiece.Image = oNewSGPiece.Image;

                     // Replace thickness
                     oSelectedSGPiece.Thickness = oNewSGPiece.Thickness;
                     oSelectedSGPiece.Color = oNewSGPiece.Color;
                     oSelectedSGPiece.Texture = oNewSGPiece.Texture;

                     // Refresh the RenderControl
                     SGHelper.RefreshRD();


                     // Remove new glass so its not flagged as invalid. Since now its a valid piece
                     for (int i = 0; i < alInvalidPieces.Count; i++)
                     {
                        if (((SGPiece)alInvalidPieces[i]).PartNumber.Equals(oNewSGPiece.PartNumber))
                        {
                           alInvalidPieces.RemoveAt(i--);
                        }
                     }
                     PiecePartNumberChanged(oSelectedSGPiece.Name);


                     Cursor.Current = Cursors.Default;
                  }

                  // Runs even when the dialog is cancelled. The grid is rebuilt and the edited
                  // piece is selected again, so the view returns to where the user was.
                  alStainedGlassList.Clear();
                  Reload();
                  this.OnImageSelected(oSelectedSGPiece.ID);
               }
               break;
         }

         // Also clears the "Loading glass types ..." text left by a cancelled layer part number
         // dialog.
         UpdateStatus("");
      }

      // --------------------------------------------------
      private void OnACTITabSelect(object sender, TabControlEventArgs e)
      {
         TabControl tab = this.tcGlassLayers;

         // Skips events raised while Reload is rebuilding and those with no selection.
         if (!bCanAddTab || tab.SelectedIndex < 0)
         {
            return;
         }

         TabPage tabPage = tab.TabPages[tab.SelectedIndex];

         // Reads the previous index before it is overwritten below. Leaving the Explore tab
         // triggers a full reload.
         if (iLastSelectedIndex == this.m_iExploreTab && this.tcGlassLayers.SelectedIndex != this.m_iExploreTab)
	      {
            this.GlassModifiedRefresh(true);
	      }

         this.iLastSelectedIndex = this.Panel.SelectedIndex;

         // A tab tagged with the string "New Layer" appends a layer. For example, with 3 existing
         // layers the name starts as "New Glass Layer 3" before SGHelper corrects it.
         if (tabPage.Tag != null && tabPage.Tag.Equals("New Layer"))
         {
            this.iLastSelectedIndex = this.Panel.SelectedIndex;
            Cursor.Current = Cursors.WaitCursor;

            string sLayerName = "New Glass Layer " + ((ArrayList)SGHelper.oSG.SGList).Count.ToString();
            sLayerName = SGHelper.GetCorrectNameForm(sLayerName);

            // The new prime container gets a fresh ID and the layer name. It is added to
            // PrimeContainers and wrapped in a new SGLayer, so the two lists grow together.
            PrimeContainer pc = new PrimeContainer();
            pc.ID = Guid.NewGuid();
            pc.sName = sLayerName;
            SGHelper.oSG.PrimeContainers.Add(pc);
            ((ArrayList)SGHelper.oSG.SGList).Add(new SGLayer(pc));

            this.GlassModifiedRefresh(true);
            // The reload may change the selection, so the tab that was selected before it is
            // restored.
            this.tcGlassLayers.SelectedIndex = iLastSelectedIndex;
         }
      }

      // --------------------------------------------------
      private void OnPropSelected(object sender, PropChangeEventArgs e)
      {
         // Highlights the piece for a user-chosen grid row. A selection made by OnImageSelected is
         // skipped once, and the flag is then re-armed for the next selection.
         if (bValid)
         {
            UpdateStatus("Highlighting selected glass ...");
            SGHelper.HighlightImage(e, oPropControls);
            UpdateStatus("");
         }
         bValid = true;
      }

      // --------------------------------------------------
      private void OnPropChanged(object sender, PropChangeEventArgs e)
      {
         // Ignores edits with no answer and edits that leave the value empty.
         if (e.Answer == null)
         {
            return;
         }

         PropAttributeItem oPropAtt = e.Attribute;

         if (oPropAtt.Attribute.ToString().Length <= 0)
         {
            return;
         }

         string sPropAttribute = oPropAtt.Attribute.ToString();

         switch (e.Attribute.Label)
         {
            // Rebuilds the piece's bevel geometry from scratch. The value "Yes" marks the piece as
            // beveled, and any other text clears the mark. A light refresh is enough here.
            case "With Bevel":
               {
                  SGPiece oPiece = (SGPiece)e.Attribute.Tag;
                  oPiece.ClearBevelPrimes();

                  // If "Yes", we set iswithbevel = true to flag that
                  // this glass has a bevel. Otherwise, we set iswithbevel = false.
                  if (sPropAttribute == "Yes")
                  {
                     oPiece.IsBeveled = true;
                  }
                  else
                  {
                     oPiece.IsBeveled = false;
                  }
                  this.GlassModifiedRefresh(false);
               }
               break;
            case "Name":
               {
                  // Modify the name of the glass
                  Cursor.Current = Cursors.WaitCursor;

                  // Values[0] is the piece and Values[1] its grid, as set in Reload. An unchanged
                  // name does nothing, and an empty name is put back.
                  SGPiece oPiece = (SGPiece)e.Attribute.Values[0];
                  PropControl oPropCtrl = (PropControl)e.Attribute.Values[1];

                  if (sPropAttribute.Equals(oPiece.Name))
                  {
                     break;
                  }

                  if (sPropAttribute == null || sPropAttribute.Length <= 0)
                  {
                     oPropAtt.Attribute = oPiece.Name;
                     oPropCtrl.Refresh();
                     break;
                  }

                  string sNewName = SGHelper.GetCorrectNameForm(sPropAttribute);
                  // The corrected name must contain "glass", ignoring case. For example, "Blue
                  // Glass 2" is accepted, while "Blue 2" is rejected and the old name is restored.
                  Regex regex = new Regex(@"glass", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);

                  if (!regex.IsMatch(sNewName))
                  {
                     MessageBox.Show(DECResources.Strings.GlassNameMustHaveAGlassKeyword);
                     oPropAtt.Attribute = oPiece.Name;
                     oPropCtrl.Refresh();
                     break;
                  }

                  // The piece's render layer takes the same name as the piece. Values[2] is the
                  // piece's category, whose header is also updated.
                  oPiece.Name = sNewName;
                  oPiece.LC.sLayerName = sNewName;

                  ((PropCategoryItem)e.Attribute.Values[2]).Label = oPiece.Name;
                  oPropCtrl.Refresh();
                  this.GlassModifiedRefresh(false);
                  Cursor.Current = Cursors.Default;
               }
               break;
            case "Layer Name":
               {
                  // Modify the name of the layer
                  Cursor.Current = Cursors.WaitCursor;

                  // Values[0] is the layer, [1] its tab page, [2] its category and [3] its grid,
                  // as set in Reload.
                  SGLayer oSGLayer = (SGLayer)e.Attribute.Values[0];
                  PropControl oPropCtrl = (PropControl)e.Attribute.Values[3];

                  if (sPropAttribute.Equals(oSGLayer.Name))
                  {
                     break;
                  }

                  if (sPropAttribute == null || sPropAttribute.Length <= 0)
                  {
                     oPropAtt.Attribute = oSGLayer.Name;
                     oPropCtrl.Refresh();
                     break;
                  }

                  string sNewName = SGHelper.GetCorrectNameForm(sPropAttribute);


                  // Checking if the pieces of the layer should be renamed too
                  string corrStr = SGHelper.GetCorrectNameForm(" to all");
                  bool bToAll = false;
                  Regex regex_to_all = new Regex(corrStr, RegexOptions.IgnoreCase);
                  if (regex_to_all.IsMatch(sNewName))
                  {
                     sNewName = sNewName.Replace(corrStr, "");
                     oPropAtt.Attribute = sNewName;
                     bToAll = true;
                  }

                  // Checking if the layer name being entered has a 'Glass' keyword in it.
                  Regex regex_glass_keyword = new Regex(@"glass", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
                  // A layer name without "glass", ignoring case, is rejected and the old name is
                  // put back.
                  if (!regex_glass_keyword.IsMatch(sNewName))
                  {
                     MessageBox.Show(DECResources.Strings.GlassLayerNameMustHaveAGlassKeyword);
                     oPropAtt.Attribute = oSGLayer.Name;
                     oPropCtrl.Refresh();
                     break;
                  }


                  // The model layer, its prime container, the tab text and the category header all
                  // take the new name.
                  oSGLayer.Name = sNewName;
                  oSGLayer.PC.sName = sNewName;

                  ((TabPage)e.Attribute.Values[1]).Text = sNewName;
                  ((PropCategoryItem)e.Attribute.Values[2]).Label = sNewName;

                  if (bToAll)
                  {
                     // Pieces are numbered from 1 in the layer's piece order. For example, layer
                     // "Red Glass" gives "Red Glass1", "Red Glass2" before name correction, and
                     // each render layer follows its piece.
                     int iCounter = 1;
                     foreach (SGPiece oSGPiece in oSGLayer.Pieces)
                     {
                        string newGlassPieceName = SGHelper.GetCorrectNameForm(sNewName + iCounter++.ToString());

                        oSGPiece.Name = newGlassPieceName;
                        oSGPiece.LC.sLayerName = newGlassPieceName;
                     }

                     // Start from 1 to skip the layer category.
                     for (int i = 1; i < oPropCtrl.Categories.Count; i++)
                     {
                        PropCategoryItem oPropCategory = (PropCategoryItem)oPropCtrl.Categories[i];
                        oPropCategory.Label = ((SGPiece)oPropCategory.Tag).Name;
                        if (oPropCategory.AttributePropItems.Count > 1)
                        {
                           ((PropAttributeItem)oPropCategory.AttributePropItems[1]).Attribute = ((SGPiece)oPropCategory.Tag).Name;
                        }
                     }
                  }

                  oPropCtrl.Refresh();
                  this.GlassModifiedRefresh(false);
                  Cursor.Current = Cursors.Default;
               }
               break;
         }
      }
      // --------------------------------------------------
      private void btn_GenerateGlass_Click(object sender, System.EventArgs e)
      {
         // The two tolerances are parsed with Convert.ToSingle under the current culture, like the
         // TryParse in the Validating handlers. The boxes still hold their values when hidden, and
         // Reload sets them to defaults.
         BtnGenerateGlassClicked(btn_GlassColor.BackColor,
                                      cb_Polyline.Checked,
                                      cb_Original.Checked,
                                      cbHideSpacer.Checked,
                                      cbHideBox.Checked,
                                      cbHideCaming.Checked,
                                      cbHideCamingID.Checked,
                                      chkRemoveHanging.Checked,
                                      System.Convert.ToSingle(txtHangingTol.Text.Trim()),
                                      chkOriginCrossing.Checked,
                                      System.Convert.ToSingle(txtOriginCrossingLength.Text.Trim()));
      }

      // --------------------------------------------------
      private void btn_GlasColor_Click(object sender, System.EventArgs e)
      {
         // The button's back color is the glass color passed to BtnGenerateGlassClicked. It is
         // taken from the dialog whatever button closed it.
         colorDialog1.ShowDialog();
         btn_GlassColor.BackColor = colorDialog1.Color;
      }

      // --------------------------------------------------
      private void OnGlassModified()
      {
         // Handler for the Explore Layers tab's GlassModified event. Edits there always cause a
         // full reload.
         GlassModifiedRefresh(true);
      }

      // --------------------------------------------------
      private void cb_Polyline_CheckedChanged(object sender, System.EventArgs e)
      {
         // Polyline output and origin lines exclude each other. Checking polyline clears and locks
         // the origin-lines box.
         if (cb_Polyline.Checked)
         {
            cb_Original.Checked = false;
            cb_Original.Enabled = false;
         }
         else
         {
            cb_Original.Enabled = true;
         }
      }

      // --------------------------------------------------
      private void btn_Cancel_Click(object sender, System.EventArgs e)
      {
         BtnGenerateGlassCancelClicked();
      }
      // --------------------------------------------------
      private void cbHideCaming_CheckedChanged(object sender, System.EventArgs e)
      {
         // Hiding the caming also hides the caming IDs and locks that box. Showing caming clears
         // the ID option and frees it.
         if (cbHideCaming.Checked)
         {
            cbHideCamingID.Checked = true;
            cbHideCamingID.Enabled = false;
         }
         else
         {
            cbHideCamingID.Checked = false;
            cbHideCamingID.Enabled = true;
         }
      }
      // --------------------------------------------------
      private void chkRemoveHanging_CheckedChanged(object sender, EventArgs e)
      {
         // The tolerance box and its label are shown only while hanging-pair removal is on.
         this.txtHangingTol.Visible = chkRemoveHanging.Checked;
         this.lblHangingTol.Visible = chkRemoveHanging.Checked;
      }

      // --------------------------------------------------
      private void chkOriginCrossing_CheckedChanged(object sender, EventArgs e)
      {
         // The minimum length box and its label are shown only while removal of pairs crossing the
         // origin is on.
         this.txtOriginCrossingLength.Visible = chkOriginCrossing.Checked;
         this.lblOriginCrossingLength.Visible = chkOriginCrossing.Checked;
      }

      // --------------------------------------------------
      // Makes sure that the input is an number. If we don't, we reset the
      // text back to default and cancel the event
      private void txtHangingTol_Validating(object sender, CancelEventArgs e)
      {
         float tolNumber;
         // The text is trimmed and parsed as a float. Text such as "0.25" passes, while "abc"
         // shows a message, keeps focus through e.Cancel and puts ".1" back.
         if (!System.Single.TryParse(this.txtHangingTol.Text.Trim(), out tolNumber))
         {
            ZALDETIABox.Show(DECResources.Strings.TheToleranceEntered + this.txtHangingTol.Text.Trim() + DECResources.Strings.IsNotValidPleaseEnterAValidNumber,
                        DECResources.Strings.InvalidData,
                        MessageBoxButtons.OK);
            e.Cancel = true;
            this.txtHangingTol.Text = DEFAULT_REMOVE_HANGING_TOLERANCE;
            this.txtHangingTol.Focus();
         }
      }

      // --------------------------------------------------
      // Makes sure that the input is an number. If we don't, we reset the
      // text back to default and cancel the event
      private void txtOriginCrossingLength_Validating(object sender, CancelEventArgs e)
      {
         float tolNumber;
         // The same check as the hanging tolerance, with ".2" as the value put back.
         if (!System.Single.TryParse(this.txtOriginCrossingLength.Text.Trim(), out tolNumber))
         {
            ZALDETIABox.Show(DECResources.Strings.TheLengthEntered + this.txtOriginCrossingLength.Text.Trim() + DECResources.Strings.IsNotValidPleaseEnterAValidNumber,
                        DECResources.Strings.InvalidData,
                        MessageBoxButtons.OK);
            e.Cancel = true;
            this.txtOriginCrossingLength.Text = DEFAULT_ORIGIN_CROSSING_LENGTH;
            this.txtOriginCrossingLength.Focus();
         }
      }
   }
}
