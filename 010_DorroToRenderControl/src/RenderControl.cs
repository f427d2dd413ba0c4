/*
 * Renders a set of prime containers into an off-screen bitmap and copies that bitmap to the screen
 * on each paint, with an optional custom background image, zoom and pan, rotation, click selection
 * and DXF or image export. Assigning PrimeContainers runs RenderDrawing.ProcessPrimeContainers,
 * which fills the total size, the drawing origin and the layer visibility list that drawing,
 * hit-testing and export all read. Redraw(Graphics) rebuilds the back buffer when it is missing or
 * RefreshBuffer is set, and keeps the RenderParams and a Graphics on the buffer so the mouse
 * handlers can turn pixels into drawing units. Releasing the left button either drags a DXF file
 * out of the control or updates the selected IDs and raises the selection events. The control
 * registers itself as an application message filter on Load for Shift+key zoom and pan and removes
 * itself again in Dispose.
 */
#region Using directives

using DorroTo.RenderControl.Primes;
using WeltaRia.WebCommon.Encryption;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;


#endregion

namespace DorroTo.RenderControl
{
    /// <summary>
    /// Summary description for RenderControl.
    /// </summary>
    public class RenderControl : System.Windows.Forms.UserControl, IMessageFilter
    {
        /// <summary>
        /// Event Handler delegate for the On Select event
        /// </summary>
        public delegate void OnSelectedImageHandler(object o);
        /// <summary>
        /// Receives a copy of the whole selection plus the ID picked by the latest click; in layer
        /// multi-select that ID is Guid.Empty when the click deselected a layer.
        /// </summary>
        public delegate void OnSelectedImagesHandler(List<Guid> Ids, Guid LatestSelection);

        /// <summary>
        /// Event Handler delegate for Rotation event
        /// </summary>
        public delegate void OnImageRotationHandler(float RotationAngle);
        /// <summary>
        /// Receives drawing-unit coordinates parsed back from the cursor labels, not pixel
        /// positions.
        /// </summary>
        public delegate void OnDoubleClickHandler(float X, float Y);
        /// <summary>
        /// BeforeDXFGeneration and AfterDXFGeneration are passed the same DXFGenerationInfo
        /// instance, so a before-handler can set SkipStandardDXFGeneration to suppress the save
        /// dialog and the after-handler sees that choice.
        /// </summary>
        public delegate void DXFGenerationHandler(DXFGenerationInfo param);
        /// <summary>
        /// Returning false vetoes the click entirely; the out list names extra IDs to add when the
        /// clicked item was not already selected.
        /// </summary>
        public delegate bool BeforeSelectedOrUnselectedImageHandler(Guid LatestSelection, bool WasSelected, bool CtrlClick, out List<Guid> AdditionalItemsToSelect);

        #region MenuItem Event Handlers

        /// <summary>
        /// Write-only; a null or empty value makes the control fall back to the first matching file
        /// in the Images folder.
        /// </summary>
        public string CustomBackgroundImage
        {
            set
            {
                SetCustomBackgroundImageSettings(value, true);
                // Marks the back buffer stale so the next paint draws the new background.
                RefreshBuffer = true;
            }
        }

        /// <summary>
        /// Reads background settings from a file name of underscore-separated parts. Example:
        /// "Images\CustomRenderBackground_Center_#FFFFFF_true.png" becomes
        /// ".\Images\CustomRenderBackground_Center_#FFFFFF_true.png"; the last segment splits into
        /// four parts, giving style "Center", colour "#FFFFFF" and draw-black true. A name with
        /// fewer than four parts leaves the previous settings untouched.
        /// </summary>
        private void SetCustomBackgroundImageSettings(string Settings, bool DefaultToFileSettings)
        {
            if (!string.IsNullOrEmpty(Settings))
            {
                if (!Settings.StartsWith(@".\"))
                {
                    // A leading backslash only needs the dot, so "\Images\x.png" becomes
                    // ".\Images\x.png", while "Images\x.png" gets the full ".\" prefix.
                    Settings = (Settings.StartsWith(@"\") ? "." : @".\") + Settings; // add the relative path prefix
                }

                if (!string.IsNullOrEmpty(Settings.Trim()) && Settings.Contains(@"\"))
                {
                    string[] Paths = Settings.Split('\\');
                    if (Paths.Length > 0)
                    {
                        // The last path segment is the file name, whose underscore parts carry the
                        // settings; the first part is the file name prefix and is ignored.
                        string[] Settinglist = Paths[Paths.Length - 1].Split('_');
                        if (Settinglist.Length >= 4)
                        {
                            customBackgroundPath = Settings;
                            customBackgroundStyle = Settinglist[1];
                            customBackgroundColor = Settinglist[2];
                            if (Settinglist[3].Split('.').Length > 0)
                            {
                                // Only the text before the first dot is parsed, so "true.png"
                                // yields "true"; bool.Parse accepts only true or false text (any
                                // letter case) and throws otherwise, which the caller either
                                // catches or lets through.
                                customDrawBlack = bool.Parse(Settinglist[3].Split('.')[0]);
                            }
                        }
                    }
                }
                // A non-empty argument never falls back to the file search, even when it could not
                // be parsed.
                return;
            }
            // The public setter passes true so an empty value searches the Images folder; the
            // search itself passes false, so an empty result clears the settings instead of
            // searching again.
            if (DefaultToFileSettings)
            {
                LoadCustomBackgroundSettingsFromFile();
            }
            else
            {
                customBackgroundPath = string.Empty;
                customBackgroundStyle = string.Empty;
                customBackgroundColor = string.Empty;
                customDrawBlack = false;
            }
        }

        /// <summary>
        /// Looks for files starting with CustomRenderBackground in .\Images\, which is resolved
        /// against the process's current directory, and applies the first one found; when none
        /// exist the current settings are kept.
        /// </summary>
        private void LoadCustomBackgroundSettingsFromFile()
        {
            try
            {
                string[] BackgroundImages = new string[] { };
                string FilePath = @".\Images\";
                if (Directory.Exists(FilePath))
                {
                    BackgroundImages = Directory.GetFiles(FilePath, "CustomRenderBackground*");
                }

                if (BackgroundImages.Length > 0)
                {
                    // The path from GetFiles already starts with ".\Images\", so it passes the
                    // prefix check unchanged.
                    SetCustomBackgroundImageSettings(BackgroundImages[0], false);
                }
            }
            catch
            {
                // eat it
            }
        }

        /// <summary>
        /// Raised after an accepted click selection, with the control itself as the argument.
        /// </summary>
        public event OnSelectedImageHandler OnSelectedImage;
        public event BeforeSelectedOrUnselectedImageHandler BeforeSelectedOrUnselectedImage;
        public event OnSelectedImagesHandler OnSelectedImages;
        public event OnImageRotationHandler OnImageRotation;
        public event OnDoubleClickHandler OnDoubleClick;
        public event DXFGenerationHandler BeforeDXFGeneration;
        public event DXFGenerationHandler AfterDXFGeneration;
        public event EventHandler CustomMenuItemsReloaded;
        public event EventHandler<CustomMenuItemClickedEventArgs> CustomMenuItemClicked;
        /// <summary>
        /// Raised only when GrilleCopyMirrorOptionVisible actually changes value.
        /// </summary>
        public event EventHandler GrilleCopyMirrorOptionVisibilityChanged;


        #endregion

        #region Fields

        /// <summary>
        /// Custom items currently inserted into the context menu; tracked so ReloadCustomMenuItems
        /// can unhook, remove and dispose them before building the next set.
        /// </summary>
        List<ToolStripMenuItem> m_oCustomMenuItems =
            new List<ToolStripMenuItem>();

        /// <summary>
        /// LayerTag entries (name plus visible flag); replaced on every PrimeContainers assignment
        /// and read by drawing, layer hit-testing, the layers dialog and DXF export.
        /// </summary>
        private ArrayList oLayers;
        /// <summary>
        /// Processed containers returned by ProcessPrimeContainers; null until a non-null list is
        /// assigned, and every draw, export and rotation path checks for that.
        /// </summary>
        private PrimeContainerList oPrimeContainers;
        /// <summary>
        /// Drawing extent in drawing units from processing; passed to CalculateScale to fit the
        /// drawing into the control.
        /// </summary>
        private float TotalWidth;
        private float TotalHeight;
        /// <summary>
        /// Zoom multiplier, where 1 is the fitted view.
        /// </summary>
        private double m_dZoom;
        /// <summary>
        /// Pan offsets, moved by mouse drag pixel deltas, by 10 per button click and by 5 per
        /// Shift+arrow key.
        /// </summary>
        private double m_dOffsetX;
        private double m_dOffsetY;
        /// <summary>
        /// Selected IDs in selection order; SelectedImageID returns the first entry, so
        /// single-select keeps the clicked ID at index 0.
        /// </summary>
        private List<Guid> m_alHotID;
        /// <summary>
        /// Layer containers picked in layer multi-select mode; cleared whenever the selection is
        /// set from code or new containers are assigned.
        /// </summary>
        private ArrayList alHotLCList;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Pixel margin around the fitted drawing, 10 from the constructor, passed to
        /// CalculateScale as an int.
        /// </summary>
        private float Margin;
        private bool fUseSmoothing;
        /// <summary>
        /// Drawing-unit origin produced by processing; the mouse-to-drawing conversion adds it back
        /// to get absolute coordinates.
        /// </summary>
        private PointF oPointOrigin;
        private bool fRemoveLeadingSpace;
        private bool fDisableHotSelect;
        private bool fWireOnly;
        private bool fBlackOnWhite;
        private bool fHideTextPrimes;
        private bool bHideDimensions;
        private bool bZoom;
        private bool bHotLayerSelectable;
        private bool bMultiSelect;
        private bool bCopyPrimeContainers;
        private bool bExportDXFLayerInfo;
        private bool bExportPolylineAsLineArcs;
        private bool bEnableDragDrop;
        private bool bExportDimensionLine;
        private string sDragDropTempFileName;
        private bool bPCasLayer;
        /// <summary>
        /// Windows message IDs compared against Message.Msg in PreFilterMessage.
        /// </summary>
        private const int WM_KEYDOWN = 256;
        private const int WM_KEYUP = 257;
        /// <summary>
        /// Current rotation in degrees; a positive value disables click selection and the DXF save
        /// menu item.
        /// </summary>
        private float m_fRotationAngle;
        private bool m_bAllowRotation;
        /// <summary>
        /// Middle-button press position; a drag adds the difference from here to m_oPointMouseUp.
        /// </summary>
        private Point m_oPointMouseDown;
        /// <summary>
        /// Pan offset committed at the last middle-button release (also by ZoomHelper), so the next
        /// drag continues from it instead of jumping back.
        /// </summary>
        private Point m_oPointMouseUp;
        /// <summary>
        /// Last cursor position in drawing units, written by UpdateMouserealPos.
        /// </summary>
        private PointF m_oPointMouseReal;
        private bool bMiddleDown;
        private bool bLeftDown;
        /// <summary>
        /// Set only by Redraw when prime containers exist, so it stays null until the first such
        /// paint; the mouse handlers rely on it for pixel-to-unit conversion.
        /// </summary>
        private RenderParams m_oRenderParams;
        private System.Drawing.Graphics m_oGraphics;
        private float fCloseTolerance;
        /// <summary>
        /// Layer container that DrawMe reports as hot; a Ctrl-click in multi-select seeds
        /// alHotLCList with it.
        /// </summary>
        private LayerContainer oLCHot;
        /// <summary>
        /// Chooses between ZoomHelper, which keeps the point under the cursor fixed, and plainly
        /// multiplying Zoom.
        /// </summary>
        private bool bMouseZoom;
        private bool bUseVD;
        private bool bZeroStartPoint;
        private bool bShowCursorPosition;
        /// <summary>
        /// Forces Redraw to rebuild the back buffer on the next paint.
        /// </summary>
        private bool RefreshBuffer;
        private System.Windows.Forms.Button btnUp;
        private System.Windows.Forms.Button btnLeft;
        private System.Windows.Forms.Button btnRight;
        private System.Windows.Forms.Button btnReset;
        private System.Windows.Forms.Button btnZoomIn;
        private System.Windows.Forms.Button btnZoomOut;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.Button btnDown;
        private System.Windows.Forms.Label lbX;
        private System.Windows.Forms.Label lbY;
        /// <summary>
        /// Back buffer that OnPaint copies to the screen; sized to the control when it is built.
        /// </summary>
        private System.Drawing.Bitmap surface;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem menuItemSaveAsDXF;
        private System.Windows.Forms.ToolStripMenuItem menuItemSaveAsImage;
        private System.Windows.Forms.ToolStripSeparator menuItemLayersSeparator;
        private System.Windows.Forms.ToolStripMenuItem menuItemLayers;
        private System.Windows.Forms.ToolStripSeparator menuItemRotateSeparator;
        private System.Windows.Forms.ToolStripMenuItem menuItemRotate;
        private System.Windows.Forms.ToolStripMenuItem menuItemSmoothing;
        private System.Windows.Forms.ToolStripMenuItem menuItemZoom;
        private System.Windows.Forms.ToolStripMenuItem menuItemReset;
        private System.Windows.Forms.ToolStripSeparator menuItemCustomSeparator;

        #endregion

        #region RenderControl Properties

        /// <summary>
        /// Custom background settings parsed from a file name; an empty path means a plain fill
        /// with FallbackBackgroundColor.
        /// </summary>
        private string customBackgroundPath = "";

        private string customBackgroundStyle = "";

        private string customBackgroundColor = "";

        /// <summary>
        /// When a background is configured, Redraw copies this into fBlackOnWhite on every buffer
        /// rebuild.
        /// </summary>
        private bool customDrawBlack = false;

        #endregion

        /// <summary>
        /// Initializes a new instance of the RenderControl class.
        /// </summary>
        public RenderControl()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();

            // Resizing then repaints the whole control instead of only the newly exposed strip.
            SetStyle(System.Windows.Forms.ControlStyles.ResizeRedraw, true);

            // Created before any selection property or handler can run, since they all use it
            // without null checks.
            m_alHotID = new System.Collections.Generic.List<Guid>();

            // set up local variables
            this.RefreshBuffer = true;
            this.Margin = 10;
            this.bZeroStartPoint = true;
            this.sDragDropTempFileName = "";
            this.fWireOnly = false;
            this.fBlackOnWhite = false;
            this.fRemoveLeadingSpace = false;
            this.fDisableHotSelect = false;
            this.fHideTextPrimes = false;
            this.bHideDimensions = false;
            this.bZoom = false;
            this.bMouseZoom = false;
            this.bShowCursorPosition = false;
            this.oPointOrigin = new PointF(0, 0);
            this.m_oPointMouseDown = new Point(0, 0);
            this.m_oPointMouseUp = new Point(0, 0);
            m_oPointMouseReal = new PointF(0, 0);
            oLayers = new ArrayList();
            this.fUseSmoothing = true;
            // Redraw reads the menu check mark rather than fUseSmoothing, so the mark has to start
            // in step with the field.
            this.menuItemSmoothing.Checked = this.fUseSmoothing;
            m_dZoom = 1.0;
            m_fRotationAngle = 0;
            m_bAllowRotation = true;
            this.bUseVD = false;
            this.bMiddleDown = false;
            bHotLayerSelectable = false;
            bMultiSelect = false;
            bCopyPrimeContainers = true;
            bExportDXFLayerInfo = false;
            bEnableDragDrop = true;
            bExportDimensionLine = true;
            this.bPCasLayer = false;
            this.fCloseTolerance = 0.1f;
            this.alHotLCList = new ArrayList();

            // Background settings are read once here, against the current directory at
            // construction time.
            LoadCustomBackgroundSettingsFromFile();

            // Defaults copied into RenderParams on each buffer rebuild.
            this.HotColor = System.Drawing.Color.Red;
            this.NotHotOpacity = 255;
            WindowFillOption = WindowFillOptions.LinearGradient;
            WindowFillInnerColor = Color.White;
            WindowFillOuterColor = Color.Blue;
            // Redraw overwrites this with the parsed custom background colour whenever that colour
            // parses.
            FallbackBackgroundColor = Color.Black;  //Default was Color.White;
            this.WindowFillWithHotColor = true;
            this.LineColorInsteadOfWhite = Color.White;
        }

        #region Refactored by Me

        /// <summary>
        /// Gets or sets a value indicating whether the show cursor position is enabled.
        /// </summary>	
        public bool ShowCursorPosition
        {
            get
            {
                return this.bShowCursorPosition;
            }
            // Only toggles label visibility; MouseMove keeps writing the labels while hidden and
            // the double-click handler still parses them.
            set
            {
                this.bShowCursorPosition = value;
                lbX.Visible = this.bShowCursorPosition;
                lbY.Visible = this.bShowCursorPosition;
            }
        }


        /// <summary>
        /// Gets or sets a value indicating whether to shift exporting to DXF to origin point of 0,0
        /// </summary>	
        public bool ZeroStartPoint
        {
            get
            {
                return this.bZeroStartPoint;
            }
            // Read only when PrimeContainers is assigned, so a change applies to the next
            // assignment.
            set
            {
                this.bZeroStartPoint = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether to use the vector draw library.
        /// enables the support of the m_oColorSelector.alLayerColors
        /// </summary>
        public bool UseVectorDrawLib
        {
            get
            {
                return this.bUseVD;
            }
            // Selects DrawVdDXF for both drag-out and menu export; the drag-out path then forces
            // polyline splitting and layer info off.
            set
            {
                this.bUseVD = value;
            }
        }


        /// <summary>
        /// Gets a value indicating the point of origin of prime containers
        /// shown on the render control, if point of origin
        /// is set to H: 1 in the Y-axis will indicate the top
        /// of the shown rendering in form section H in the Y-Axis
        /// </summary>
        public PointF PointOrigin
        {
            // Filled as an out value by ProcessPrimeContainers; stays (0,0) until containers are
            // assigned.
            get
            {
                return this.oPointOrigin;
            }
        }
        /// <summary>
        /// Gets or sets a value indicating whether to support PCas Layer in DXF export
        /// </summary>	
        public bool PCasLayer
        {
            // Read when a DXF is written, both on drag-out and from the save menu.
            get { return this.bPCasLayer; }
            set { this.bPCasLayer = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether to export the polylines as a combination or lines and
        /// arcs instead of using the polyline command.
        /// </summary>	
        public bool ExportPolylineAsLineArcs
        {
            get
            {
                return this.bExportPolylineAsLineArcs;
            }
            // Read when a DXF is written; the VD drag-out path overrides it to false.
            set
            {
                this.bExportPolylineAsLineArcs = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether to export the DXF with layer information
        /// </summary>	
        public bool ExportDXFLayerInfo
        {
            get
            {
                return this.bExportDXFLayerInfo;
            }
            // Read by the non-VD export paths; the VD drag-out path turns it off.
            set
            {
                this.bExportDXFLayerInfo = value;
            }
        }
        /// <summary>
        /// Gets or sets a value indicating whether to allow drag and drop with DXF
        /// </summary>	
        public bool EnableDragDrop
        {
            get
            {
                return this.bEnableDragDrop;
            }
            // When false, releasing the left button outside the control does not start a DXF drag.
            set
            {
                this.bEnableDragDrop = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether to Export Dimension Lines
        /// </summary>	
        public bool ExportDimensionLine
        {
            get
            {
                return this.bExportDimensionLine;
            }
            set
            {
                this.bExportDimensionLine = value;
            }
        }

        /// <summary>
        /// Gets a value indicating the render control parameters
        /// </summary>
        public RenderParams RenderControlParams
        {
            // Null until the first paint with containers; replaced by a new object on every buffer
            // rebuild.
            get
            {
                return this.m_oRenderParams;
            }
        }

        /// <summary>
        /// Gets a value indicating the render control Graphics
        /// </summary>
        public System.Drawing.Graphics RenderControlGraphics
        {
            // Draws on the back buffer and is disposed and replaced whenever the buffer is
            // rebuilt, so a caller must not keep it across paints.
            get
            {
                return this.m_oGraphics;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating the file name of the temp file to use during drag and drop
        /// if empty string "", the file name dragdrop.dxf will be used
        /// </summary>
        public string DragDropTempFileName
        {
            get
            {
                return this.sDragDropTempFileName;
            }
            // The file is written in the control's assembly folder; an empty name is replaced by
            // "dragdrop.dxf" at the first drag and that name is then kept.
            set
            {
                this.sDragDropTempFileName = value;
            }
        }


        /// <summary>
        /// Gets or sets a value indicating the tolerance used to determine if a prime is hovered over
        /// </summary>
        public float CloseTolerance
        {
            get
            {
                return this.fCloseTolerance;
            }
            // Passed to PrimeHelper.IsPointOnPrimes, which is used only for layer hit-testing when
            // HotLayerSelectable is true.
            set
            {
                this.fCloseTolerance = value;
            }
        }

        /// <summary>
        /// Gets or sets the zoom multiplier for the drawing
        /// </summary>
        /// <value>A value of 1 means no zoom</value>
        public double Zoom
        {
            get { return m_dZoom; }
            // Each setter invalidates, so every zoom or pan step repaints.
            set { m_dZoom = value; this.Invalidate(); }
        }

        /// <summary>
        /// Gets or sets the zoom offset from center in the X-Axis
        /// </summary>
        public double OffsetX
        {
            get { return m_dOffsetX; }
            set { m_dOffsetX = value; this.Invalidate(); }
        }

        /// <summary>
        /// Gets or sets the zoom offset from center in the Y-Axis
        /// </summary>
        public double OffsetY
        {
            get { return m_dOffsetY; }
            set { m_dOffsetY = value; this.Invalidate(); }
        }
        /// <summary>
        /// Gets or sets a value indicating whether to hide the text primes in the rendering
        /// </summary>	
        public bool HideTextPrimes
        {
            get
            {
                return this.fHideTextPrimes;
            }
            // Also passed to ProcessPrimeContainers at assignment time as well as to the draw
            // calls.
            set
            {
                this.fHideTextPrimes = value;
                this.Invalidate();
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether to hide the dimensions in the rendering
        /// </summary>	
        public bool HideDimensions
        {
            get
            {
                return this.bHideDimensions;
            }
            set
            {
                this.bHideDimensions = value;
                this.Invalidate();
            }
        }
        /// <summary>
        /// Gets or sets a value indicating whether to remove the leading space in the rendering
        /// </summary>	
        public bool RemoveLeadingSpace
        {
            get
            {
                return this.fRemoveLeadingSpace;
            }

            // Passed to ProcessPrimeContainers on assignment and to RenderDrawing when drawing
            // rotated or saving an image.
            set
            {
                this.fRemoveLeadingSpace = value;
                this.Invalidate();
            }
        }
        /// <summary>
        /// Gets or sets a value indicating whether to allow the hot highlighting or to enable
        /// the user to select shapes of the rendering.
        /// </summary>	
        public bool DisableHotSelect
        {
            get
            {
                return this.fDisableHotSelect;
            }

            // When true, left clicks leave the selection unchanged; drag-out export still works.
            set
            {
                this.fDisableHotSelect = value;
                this.Invalidate();
            }
        }


        /// <summary>
        /// Gets or sets a value indicating whether to allow hot color on individual layers
        /// </summary>
        public bool HotLayerSelectable
        {
            get
            {
                return this.bHotLayerSelectable;
            }

            // Switches click hit-testing from whole containers via FindBestMatch to individual
            // visible layers tested against CloseTolerance.
            set
            {
                this.bHotLayerSelectable = value;
                this.Invalidate();
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether to copy the prime containers
        /// </summary>
        public bool CopyPrimeContainers
        {
            get
            {
                return this.bCopyPrimeContainers;
            }

            // Read only at PrimeContainers assignment; passed to ProcessPrimeContainers as its
            // copy flag.
            set
            {
                this.bCopyPrimeContainers = value;
            }
        }
        /// <summary>
        /// Gets or sets a value indicating whether to multi select
        /// </summary>
        public bool MultiSelect
        {
            get
            {
                return this.bMultiSelect;
            }

            // With multi-select, a click without Ctrl clears the selection first and a click with
            // Ctrl extends or toggles it.
            set
            {
                this.bMultiSelect = value;
            }
        }

        public ArrayList HotLCList
        {
            // Returns the live list, so edits by the caller change what DrawMe highlights.
            get
            {
                return this.alHotLCList;
            }
        }
        public void SetHotLCList(ArrayList HotLCList)
        {
            // Replaces the reference without invalidating; the next PrimeContainers assignment
            // replaces it again with an empty list.
            this.alHotLCList = HotLCList;
        }
        public ArrayList LayersVisibility
        {
            // Returns the live list, so changing a LayerTag's visibility here affects the next
            // paint and export.
            get { return oLayers; }
        }
        public void SetLayersVisibility(ArrayList LayersVisibility)
        {
            // Replaces the reference without invalidating; the next PrimeContainers assignment
            // overwrites it with the processed layer list.
            oLayers = LayersVisibility;
        }
        /// <summary>
        /// Gets or sets a value indicating whether to use the wire only render
        /// </summary>	
        public bool WireOnly
        {
            get
            {
                return fWireOnly;
            }

            // Does not invalidate; the value is used on the next buffer rebuild.
            set
            {
                fWireOnly = value;
            }
        }
        /// <summary>
        /// Gets or sets a value indicating whether to use the black on white mode
        /// </summary>	
        public bool BlackOnWhite
        {
            get
            {
                return fBlackOnWhite;
            }

            // Redraw reassigns fBlackOnWhite from the custom background settings each time it
            // rebuilds the buffer, so a value set here lasts only until then.
            set
            {
                fBlackOnWhite = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating the Id of the prime container that has been hot selected
        /// </summary>
        public Guid SelectedImageID
        {
            // Returns the first selected ID, or Guid.Empty when nothing is selected.
            get
            {
                if (m_alHotID.Count > 0)
                {
                    return m_alHotID[0];
                }
                else
                {
                    return Guid.Empty;
                }
            }
            // Replaces the selection with exactly this ID, even Guid.Empty, clears layer picks and
            // repaints; no selection event is raised.
            set
            {
                m_alHotID.Clear();
                m_alHotID.Add(value);
                this.alHotLCList.Clear();
                this.Invalidate();
            }
        }
        /// <summary>
        /// Returns the live list, not a copy.
        /// </summary>
        public System.Collections.Generic.List<Guid> SelectedImageIDs
        {
            get { return this.m_alHotID; }
        }



        /// <summary>
        /// Copies the IDs in order and skips duplicates, so {A, B, A} selects A then B; layer picks
        /// are cleared and no event is raised.
        /// </summary>
        public void SetActiveImageItems(System.Collections.Generic.List<Guid> WindowIDS)
        {
            this.m_alHotID.Clear();
            foreach (Guid g in WindowIDS)
            {
                if (!m_alHotID.Contains(g)) { m_alHotID.Add(g); }
            }

            this.alHotLCList.Clear();
            this.Invalidate();
        }

        public bool ImageRotated
        {
            get
            {
                // True for any non-zero angle, including negative ones, while the selection and
                // DXF checks only react to positive angles.
                return (m_fRotationAngle != 0f);
            }
        }



        /// <summary>
        /// Property to allow or disallow rotation of prime containers inside the render control
        /// </summary>
        public bool AllowRotation
        {
            get { return m_bAllowRotation; }
            set { m_bAllowRotation = value; }
        }


        /// <summary>
        /// Browsable(false) keeps these colour and fill settings out of the designer's property
        /// grid; they are copied into RenderParams on each buffer rebuild.
        /// </summary>
        [Browsable(false)]
        public Color HotColor { get; set; }
        [Browsable(false)]
        public byte NotHotOpacity { get; set; }
        [Browsable(false)]
        public WindowFillOptions WindowFillOption { get; set; }
        [Browsable(false)]
        public Color WindowFillInnerColor { get; set; }
        [Browsable(false)]
        public Color WindowFillOuterColor { get; set; }
        [Browsable(false)]
        public bool WindowFillWithHotColor { get; set; }

        [Browsable(false)]
        public Color LineColorInsteadOfWhite { get; set; }
        public Color FallbackBackgroundColor { get; set; }

        /// <summary>
        /// When true, Redraw fills with FallbackBackgroundColor instead of the parsed colour and
        /// forces black-on-white off; the background image is still drawn.
        /// </summary>
        [Browsable(false)]
        public bool SkipDuplicateCustomBackgroundSettings { get; set; } = false;

        /// <summary>
        /// Set the rotation angle of all prime containers and 
        /// then redraw the render control.
        /// </summary>
        /// <param name="Angle">Desired Angle</param>
        public void SetRotationAngle(float Angle)
        {
            // Without containers the stored angle is left as is, but the control still repaints.
            if (this.oPrimeContainers != null)
            {
                foreach (PrimeContainer oPC in this.oPrimeContainers)
                {
                    // Each container carries its own angle; Redraw later reads it back through
                    // CalculateRotationAngle.
                    oPC.RotationAngle = Angle;
                }
                m_fRotationAngle = Angle;
            }

            this.Invalidate();
        }

        /// <summary>
        /// Gets or sets the IList of PrimeContainers to use as the source for rendering
        /// in this control
        /// </summary>
        public ArrayList PrimeContainers
        {
            get
            {
                return oPrimeContainers;
            }
            set
            {
                // Only the layer picks are reset; the selected IDs survive a reload, so IDs
                // present in the new data stay highlighted.
                this.alHotLCList = new ArrayList();
                // make a copy of all PrimeContainers
                if (value != null)
                {
                    // Returns the processed list and writes total width, height, origin and a new
                    // layer list through out parameters; Redraw and hit-testing read those fields
                    // together, so they must all come from the same call. A null value leaves
                    // everything from the previous assignment in place.
                    oPrimeContainers = RenderDrawing.ProcessPrimeContainers(value, bCopyPrimeContainers, bZeroStartPoint, this.HideDimensions, this.HideTextPrimes, false, this.fRemoveLeadingSpace, out TotalWidth, out TotalHeight, out oPointOrigin, out oLayers);

                    // calculate rotation angles
                    float RotationAngle = 0f;
                    // When the containers report a rotation that differs from the stored one, the
                    // new angle is stored, listeners are told and the control repaints; the
                    // containers already carry that angle, so they are not touched.
                    if (RenderDrawing.CalculateRotationAngle(oPrimeContainers, ref RotationAngle))
                    {
                        if (m_fRotationAngle != RotationAngle)
                        {
                            m_fRotationAngle = RotationAngle;

                            if (OnImageRotation != null)
                            {
                                OnImageRotation(RotationAngle);
                            }

                            this.Invalidate();
                        }
                    }
                    else
                    {
                        // When no rotation is reported but a positive angle was in effect, the
                        // containers are reset to the angle the call left in RotationAngle (0
                        // unless it changed it) and listeners are told.
                        if (m_fRotationAngle > 0)
                        {
                            SetRotationAngle(RotationAngle);

                            if (OnImageRotation != null)
                            {
                                OnImageRotation(RotationAngle);
                            }
                        }
                    }
                }
            }
        }
        private bool m_bGrilleCopyMirrorOptionVisible = false;
        /// <summary>
        /// Gets or sets whether the ability to copy/mirror grille from another glass location, this requires 2 images to be in the render control
        /// and triggers a menu item to be visible when right clicking on the render control.
        /// </summary>
        [DefaultValue(false)]
        public bool GrilleCopyMirrorOptionVisible
        {
            get { return m_bGrilleCopyMirrorOptionVisible; }
            set
            {
                // Assigning the same value twice raises nothing.
                if (m_bGrilleCopyMirrorOptionVisible != value)
                {
                    m_bGrilleCopyMirrorOptionVisible = value;
                    this.OnGrilleCopyMirrorOptionVisibilityChanged();
                }
            }
        }

        #endregion

        /// <summary>
        /// Set whether a visibility layer entry should be visible.
        /// </summary>
        /// <param name="sLayerName">Name of the visibilty layer</param>
        /// <param name="visible">Value is true if layer should be visible.</param>
        /// <returns>Value is true if layer name exists.</returns>
        public bool SetLayerVisibility(string sLayerName, bool visible)
        {
            // Matches the first LayerTag whose name equals sLayerName exactly (case-sensitive) and
            // does not repaint; returns false when no tag has that name.
            bool bResult = false;

            foreach (LayerTag lt in oLayers)
            {
                if (lt.sName == sLayerName)
                {
                    lt.fVisible = visible;
                    bResult = true;
                    break;

                }
            }

            return bResult;
        }

        /// <summary>
        /// Gets the width of the full drawing.
        /// </summary>
        public float CalulatedWidth
        {
            get
            {
                return TotalWidth;
            }
        }

        /// <summary>
        /// Gets the height of the full drawing.
        /// </summary>
        public float CalculatedHeight
        {
            get
            {
                return TotalHeight;
            }
        }

        /// <summary>
        /// Only invalidates and always returns true; the actual drawing happens in OnPaint through
        /// Redraw(Graphics).
        /// </summary>
        public bool Redraw()
        {
            // calls the paint event handler to draw the objects
            this.Invalidate();
            return true;
        }


        protected List<ToolStripMenuItem> CustomMenuItems
        {
            // ReloadCustomMenuItems uses this list to find its previous items and remove them from
            // the menu strip.
            get { return m_oCustomMenuItems; }   // used to track via cleaning code
        }

        /// <summary>
        /// Get's the list of custom MenuItems.
        /// </summary>
        /// <returns>A ToolStripMenuItem array containing custom menu items.</returns>
        public ToolStripMenuItem[] GetCustomMenuItems()
        {
            // Returns a snapshot array, so later reloads do not change what a caller already
            // holds.
            return CustomMenuItems.ToArray();
        }

        /// <summary>
        /// The Graphics created on the surface is released before the bitmap it draws on; both
        /// fields are nulled so Redraw knows to rebuild.
        /// </summary>
        private void CleanBuffers()
        {
            if (m_oGraphics != null)
            {
                m_oGraphics.Dispose();
                m_oGraphics = null;
            }
            if (surface != null)
            {
                surface.Dispose();
                surface = null;
            }
        }

        /// <summary>
        /// Draws the current set of prime container into the back buffer.
        /// </summary>
        /// <param name="grph">Graphics that is being painted.</param>
        /// <returns>Returns true if all the drawings are done successfully.</returns>
        private bool Redraw(Graphics grph)
        {
            // The passed Graphics is only checked for null; all drawing goes into the surface
            // bitmap, which OnPaint then copies. Returns true whether or not the buffer was
            // rebuilt.
            if (grph == null) return false;
            // only redraw if the bitmap buffer/ back buffer is invalid
            if (this.RefreshBuffer || surface == null)
            {
                // The buffer is rebuilt whenever RefreshBuffer is true or no surface exists yet.
                CleanBuffers();

                // A minimised or zero-sized control would make the Bitmap constructor throw, so
                // each dimension is held at least at 1 pixel.
                int xxWidth = Math.Max(1, this.Width);
                int yyHeight = Math.Max(1, this.Height);

                if (!string.IsNullOrEmpty(this.customBackgroundPath))
                {
                    // Blank control-sized bitmap used when the file is missing or fails to load,
                    // so the placement code below always has an image.
                    System.Drawing.Bitmap bitmapImage = new System.Drawing.Bitmap(xxWidth, yyHeight);

                    try
                    {
                        if (File.Exists(this.customBackgroundPath))
                        {
                            // The loaded image is copied into a new Bitmap and the original
                            // disposed, so nothing keeps the loaded image alive past this point.
                            Image img = FENMEROEncryptedHelper.LoadImage(this.customBackgroundPath);
                            if (img != null)
                            {
                                bitmapImage.Dispose();
                                bitmapImage = new System.Drawing.Bitmap(img);
                                img.Dispose();
                            }
                        }
                    }
                    catch
                    {
                        // Any load failure replaces a partly loaded image with a blank one of
                        // control size.
                        bitmapImage.Dispose();
                        bitmapImage = new System.Drawing.Bitmap(xxWidth, yyHeight);
                    }
                    // Setting 96 DPI makes the unscaled DrawImage calls below draw the image at
                    // its pixel size instead of rescaling it by the file's stored resolution.
                    bitmapImage.SetResolution(96, 96);

                    surface = new System.Drawing.Bitmap(xxWidth, yyHeight);
                    Graphics grphBitmap = System.Drawing.Graphics.FromImage(surface);
                    // ColorTranslator.FromHtml accepts forms such as "#RRGGBB" or a known colour
                    // name and throws on other text, which sends control to the catch.
                    try
                    {
                        //Try to process input string using passed string value
                        Color c = this.SkipDuplicateCustomBackgroundSettings ? FallbackBackgroundColor : System.Drawing.ColorTranslator.FromHtml(this.customBackgroundColor);
                        grphBitmap.Clear(c);
                        //Fix for an apostrophe in a file name, or some garbage in a file name, to fallback to a predefined color.
                        FallbackBackgroundColor = c;
                    }
                    catch
                    {
                        //Fail back on input, can even be passed a custom color remembered for a user
                        grphBitmap.Clear(FallbackBackgroundColor);
                    }

                    // Placement of the background image. Example for "Center": control 800x600,
                    // image 200x100 draws at (300, 250). Anchored styles produce negative offsets
                    // when the image is larger than the control, which crops it; an unknown or
                    // empty style draws at the top-left unscaled.
                    switch (this.customBackgroundStyle)
                    {
                        case "AnchorTopRight":
                            grphBitmap.DrawImage(bitmapImage, xxWidth - bitmapImage.Width, 0);
                            break;
                        case "AnchorBottomLeft":
                            grphBitmap.DrawImage(bitmapImage, 0, yyHeight - bitmapImage.Height);
                            break;
                        case "AnchorBottomRight":
                            grphBitmap.DrawImage(bitmapImage, xxWidth - bitmapImage.Width, yyHeight - bitmapImage.Height);
                            break;
                        case "Center":
                            grphBitmap.DrawImage(bitmapImage, (xxWidth - bitmapImage.Width) / 2, (yyHeight - bitmapImage.Height) / 2);
                            break;
                        case "Scale":
                            {
                                int imagexxx = 0;
                                int imageYyy = 0;
                                float myscale = 0;
                                // "Scale" fits the whole image without distortion. Example:
                                // control 800x600, image 400x400 gives scaleX 2 and scaleY 1.5;
                                // the smaller 1.5 wins, the image is drawn 600x600 and centred
                                // horizontally at x = (800 - 600) / 2 = 100.
                                float scaleX = (float)(xxWidth) / (float)(bitmapImage.Width);
                                float scaleY = (float)(yyHeight) / (float)(bitmapImage.Height);

                                if (scaleY < scaleX)
                                {
                                    myscale = scaleY;
                                    // Convert.ToInt16 rounds to the nearest even integer on a tie
                                    // and throws outside the short range.
                                    imagexxx = Convert.ToInt16(((float)(xxWidth) - ((float)(bitmapImage.Width) * myscale)) / 2);
                                }
                                else
                                {
                                    myscale = scaleX;
                                    imageYyy = Convert.ToInt16(((float)(yyHeight) - ((float)(bitmapImage.Height) * myscale)) / 2);
                                }

                                int IDDimageWidth = (int)(bitmapImage.Width * myscale);
                                int IDDimageHeight = (int)(bitmapImage.Height * myscale);
                                grphBitmap.DrawImage(bitmapImage, new Rectangle(imagexxx, imageYyy, IDDimageWidth, IDDimageHeight), new Rectangle(0, 0, bitmapImage.Width, bitmapImage.Height), GraphicsUnit.Pixel);
                                break;
                            }
                        case "Stretch":
                            // "Stretch" fills the control exactly and may distort the aspect
                            // ratio.
                            grphBitmap.DrawImage(bitmapImage, 0, 0, xxWidth, yyHeight);
                            break;
                        default:
                            grphBitmap.DrawImage(bitmapImage, 0, 0);
                            break;
                    }
                    grphBitmap.Dispose();
                    bitmapImage.Dispose();
                }
                else
                {
                    // Without a custom background the buffer is just cleared with the fallback
                    // colour.
                    surface = new System.Drawing.Bitmap(xxWidth, yyHeight);
                    Graphics grphBitmap = System.Drawing.Graphics.FromImage(surface);
                    grphBitmap.Clear(this.FallbackBackgroundColor);
                    grphBitmap.Dispose();
                }


                // Prime drawing happens on a second Graphics over the finished background; just
                // before it, fBlackOnWhite is reset from the background settings, and with no
                // containers the buffer holds only the background.
                using (Graphics g = System.Drawing.Graphics.FromImage(surface))
                {
                    // set the black on white mode
                    fBlackOnWhite =
                        this.SkipDuplicateCustomBackgroundSettings ?
                        false : this.customDrawBlack;

                    // see if valid drawing object
                    if (this.oPrimeContainers != null)
                    {
                        // get the rotation angle first
                        float RotationAngle = 0f;
                        // The angle is recomputed from the containers on each rebuild and stored,
                        // so the context menu and selection checks see the drawn angle.
                        bool bCalculated = RenderDrawing.CalculateRotationAngle(this.oPrimeContainers, ref RotationAngle);
                        m_fRotationAngle = RotationAngle;
                        // CalculateScale maps the drawing extent onto control pixels using margin,
                        // zoom and offsets; the result also drives mouse conversion until the next
                        // rebuild. Smoothing comes from the menu check mark.
                        RenderHelper theRenderHelper = new RenderHelper();
                        // calculate the scale                        
                        RenderParams oRP = theRenderHelper.CalculateScale(this.TotalWidth, this.TotalHeight, (float)this.Width, this.Height, Convert.ToInt32(this.Margin), this.oPointOrigin, fBlackOnWhite, fWireOnly, this.menuItemSmoothing.Checked, this.m_dZoom, this.m_dOffsetX, this.m_dOffsetY);
                        oRP.HotColor = this.HotColor;
                        oRP.NotHotOpacity = this.NotHotOpacity;
                        oRP.WindowFillOption = this.WindowFillOption;
                        oRP.WindowFillInnerColor = this.WindowFillInnerColor;
                        oRP.WindowFillOuterColor = this.WindowFillOuterColor;
                        oRP.WindowFillWithHotColor = this.WindowFillWithHotColor;
                        // Uses FallbackBackgroundColor, which the colour parse above may have just
                        // replaced with the custom colour.
                        oRP.BackgroundColor = this.FallbackBackgroundColor;
                        oRP.LineColorInsteadOfWhite = this.LineColorInsteadOfWhite;
                        // These render parameters and graphics are kept for mouse hit-testing and
                        // coordinate display. m_oGraphics draws on the back buffer and is released
                        // when the buffer is rebuilt.
                        m_oRenderParams = oRP;
                        m_oGraphics = System.Drawing.Graphics.FromImage(surface);


                        // A reported rotation is drawn through a RenderDrawing instance into a
                        // transparent overlay that is then laid over the background; otherwise the
                        // static DrawMe draws straight onto the buffer with the selection lists,
                        // which highlights selected items and sets oLCHot. Only the DrawMe branch
                        // updates oLCHot.
                        if (bCalculated)
                        {
                            // draw using render drawing - to get rotation
                            // with minimized flicker
                            var renderDrawing = new RenderDrawing();
                            renderDrawing.RemoveLeadingSpace = this.fRemoveLeadingSpace;
                            renderDrawing.PrimeContainers = this.oPrimeContainers;
                            renderDrawing.LayerVisibility = this.oLayers;
                            renderDrawing.BlackOnWhite = false;
                            renderDrawing.HideDimensions = this.bHideDimensions;
                            renderDrawing.HideTextPrimes = this.fHideTextPrimes;
                            renderDrawing.WireOnly = this.fWireOnly;
                            renderDrawing.Margin = (int)this.Margin;
                            renderDrawing.Zoom = this.m_dZoom;
                            renderDrawing.OffsetX = this.m_dOffsetX;
                            renderDrawing.OffsetY = this.m_dOffsetY;
                            // bmpRotate and grfxRotated are disposed once the rotated drawing has
                            // been composited onto the surface.
                            Bitmap bmpRotate = new Bitmap(xxWidth, yyHeight);
                            Graphics grfxRotated = Graphics.FromImage(bmpRotate);
                            renderDrawing.DrawOnMe(grfxRotated, surface.Width, surface.Height, this.fBlackOnWhite, renderDrawing.WireOnly, Color.Transparent, null, oRP);
                            g.DrawImage(bmpRotate, 0, 0);
                            grfxRotated.Dispose();
                            bmpRotate.Dispose();
                        }
                        else
                        {
                            // draw using render helper static method - Faster
                            RenderDrawing.DrawMe(g, this.oPrimeContainers, this.oLayers, oRP, this.m_alHotID, out this.oLCHot, this.bHotLayerSelectable, this.HideTextPrimes, this.HideDimensions, this.bMultiSelect, this.alHotLCList);
                        }
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Linear search that stops at the first container whose layer list contains oLC (by
        /// Equals); an empty list returns false.
        /// </summary>
        public static bool HasLayer(List<PrimeContainer> alPrimes, LayerContainer oLC)
        {
            bool bResult = false;
            foreach (PrimeContainer oPC in alPrimes)
            {
                if (oPC.oLayers.Contains(oLC))
                {
                    bResult = true;
                    break;
                }
            }
            return bResult;
        }

        /// <summary>
        /// Same search as HasLayer, over each container's prime list.
        /// </summary>
        public static bool HasPrime(List<PrimeContainer> alPrimes, IDrawItems prime)
        {
            bool bResult = false;
            foreach (PrimeContainer oPC in alPrimes)
            {
                if (oPC.oPrimes.Contains(prime))
                {
                    bResult = true;
                    break;
                }
            }
            return bResult;
        }

        private bool HidePrime(IDrawItems prime)
        {
            // True for a text prime while text is hidden, or a dimension line while dimensions are
            // hidden.
            return (fHideTextPrimes && prime is DrawText) || (bHideDimensions && prime is DrawDimensionLine);
        }

        public static bool IsGlassLayer(LayerContainer oLC)
        {
            // Exact, case-sensitive match against three layer names.
            return oLC.sLayerName == "Glass" || oLC.sLayerName == "Top Glass" || oLC.sLayerName == "Bottom Glass";
        }

        /// <summary>
        /// Clean Up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Unhooks the designer-wired handlers and clears the subscribers of most public
            // events, so this control no longer holds references to those subscribers after
            // disposal.
            if (disposing)
            {
                menuItemSaveAsDXF.Click -= menuItemSaveAsDXF_Click;
                menuItemSaveAsImage.Click -= menuItemSaveAsImage_Click;
                menuItemLayers.Click -= menuItemLayers_Click;
                menuItemRotate.Click -= menuItemRotate_Click;
                menuItemSmoothing.Click -= menuItemSmoothing_Click;
                menuItemZoom.Click -= menuItemZoom_Click;
                menuItemReset.Click -= menuItemReset_Click;
                btnUp.Click -= btnUp_Click;
                btnLeft.Click -= btnLeft_Click;
                btnRight.Click -= btnRight_Click;
                btnDown.Click -= btnDown_Click;
                btnReset.Click -= btnReset_Click;
                btnZoomIn.Click -= btnZoomIn_Click;
                btnZoomOut.Click -= btnZoomOut_Click;
                Load -= RenderControl_Load;
                this.MouseUp -= RenderControl_MouseUp;
                this.DoubleClick -= RenderControl_DoubleClick;
                this.MouseMove -= RenderControl_MouseMove;
                this.MouseWheel -= RenderControl_MouseWheel;
                this.MouseDown -= RenderControl_MouseDown;

                if (this.BeforeDXFGeneration != null)
                {
                    // GetInvocationList returns a separate array, so removing handlers while
                    // looping over it is allowed.
                    foreach (var del in BeforeDXFGeneration.GetInvocationList())
                    {
                        BeforeDXFGeneration -= (DXFGenerationHandler)del;
                    }
                }
                if (this.OnSelectedImage != null)
                {
                    foreach (var del in OnSelectedImage.GetInvocationList())
                    {
                        OnSelectedImage -= (OnSelectedImageHandler)del;
                    }
                }
                if (this.OnSelectedImages != null)
                {
                    foreach (var del in OnSelectedImages.GetInvocationList())
                    {
                        OnSelectedImages -= (OnSelectedImagesHandler)del;
                    }
                }
                if (this.OnDoubleClick != null)
                {
                    foreach (var del in OnDoubleClick.GetInvocationList())
                    {
                        OnDoubleClick -= (OnDoubleClickHandler)del;
                    }
                }

                if (this.AfterDXFGeneration != null)
                {
                    foreach (var del in AfterDXFGeneration.GetInvocationList())
                    {
                        AfterDXFGeneration -= (DXFGenerationHandler)del;
                    }
                }
                if (this.BeforeSelectedOrUnselectedImage != null)
                {
                    foreach (var del in BeforeSelectedOrUnselectedImage.GetInvocationList())
                    {
                        BeforeSelectedOrUnselectedImage -= (BeforeSelectedOrUnselectedImageHandler)del;
                    }
                }
                if (this.GrilleCopyMirrorOptionVisibilityChanged != null)
                {
                    foreach (var del in GrilleCopyMirrorOptionVisibilityChanged.GetInvocationList())
                    {
                        GrilleCopyMirrorOptionVisibilityChanged -= (System.EventHandler)del;
                    }
                }
                // Pairs with AddMessageFilter in the Load handler; without this, the application
                // would keep the disposed control registered and keep calling PreFilterMessage.
                Application.RemoveMessageFilter((IMessageFilter)this);
                // Releases the back buffer and its Graphics after the handlers that could trigger
                // a repaint are gone.
                CleanBuffers();
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RenderControl));
            this.btnUp = new System.Windows.Forms.Button();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.btnLeft = new System.Windows.Forms.Button();
            this.btnRight = new System.Windows.Forms.Button();
            this.btnDown = new System.Windows.Forms.Button();
            this.btnReset = new System.Windows.Forms.Button();
            this.btnZoomIn = new System.Windows.Forms.Button();
            this.btnZoomOut = new System.Windows.Forms.Button();
            this.lbX = new System.Windows.Forms.Label();
            this.lbY = new System.Windows.Forms.Label();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.menuItemSaveAsDXF = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemSaveAsImage = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemLayersSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.menuItemLayers = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemRotateSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.menuItemRotate = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemSmoothing = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemZoom = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemReset = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemCustomSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.contextMenuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnUp
            // 
            resources.ApplyResources(this.btnUp, "btnUp");
            this.btnUp.BackColor = System.Drawing.SystemColors.Control;
            this.btnUp.ImageList = this.imageList1;
            this.btnUp.Name = "btnUp";
            this.btnUp.UseVisualStyleBackColor = false;
            this.btnUp.Click += new System.EventHandler(this.btnUp_Click);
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
            // 
            // btnLeft
            // 
            resources.ApplyResources(this.btnLeft, "btnLeft");
            this.btnLeft.BackColor = System.Drawing.SystemColors.Control;
            this.btnLeft.ImageList = this.imageList1;
            this.btnLeft.Name = "btnLeft";
            this.btnLeft.UseVisualStyleBackColor = false;
            this.btnLeft.Click += new System.EventHandler(this.btnLeft_Click);
            // 
            // btnRight
            // 
            resources.ApplyResources(this.btnRight, "btnRight");
            this.btnRight.BackColor = System.Drawing.SystemColors.Control;
            this.btnRight.ImageList = this.imageList1;
            this.btnRight.Name = "btnRight";
            this.btnRight.UseVisualStyleBackColor = false;
            this.btnRight.Click += new System.EventHandler(this.btnRight_Click);
            // 
            // btnDown
            // 
            resources.ApplyResources(this.btnDown, "btnDown");
            this.btnDown.BackColor = System.Drawing.SystemColors.Control;
            this.btnDown.ImageList = this.imageList1;
            this.btnDown.Name = "btnDown";
            this.btnDown.UseVisualStyleBackColor = false;
            this.btnDown.Click += new System.EventHandler(this.btnDown_Click);
            // 
            // btnReset
            // 
            resources.ApplyResources(this.btnReset, "btnReset");
            this.btnReset.BackColor = System.Drawing.SystemColors.Control;
            this.btnReset.ImageList = this.imageList1;
            this.btnReset.Name = "btnReset";
            this.btnReset.UseVisualStyleBackColor = false;
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            // 
            // btnZoomIn
            // 
            resources.ApplyResources(this.btnZoomIn, "btnZoomIn");
            this.btnZoomIn.BackColor = System.Drawing.SystemColors.Control;
            this.btnZoomIn.Name = "btnZoomIn";
            this.btnZoomIn.UseVisualStyleBackColor = false;
            this.btnZoomIn.Click += new System.EventHandler(this.btnZoomIn_Click);
            // 
            // btnZoomOut
            // 
            resources.ApplyResources(this.btnZoomOut, "btnZoomOut");
            this.btnZoomOut.BackColor = System.Drawing.SystemColors.Control;
            this.btnZoomOut.Name = "btnZoomOut";
            this.btnZoomOut.UseVisualStyleBackColor = false;
            this.btnZoomOut.Click += new System.EventHandler(this.btnZoomOut_Click);
            // 
            // lbX
            // 
            resources.ApplyResources(this.lbX, "lbX");
            this.lbX.BackColor = System.Drawing.Color.Black;
            this.lbX.ForeColor = System.Drawing.Color.Silver;
            this.lbX.Name = "lbX";
            // 
            // lbY
            // 
            resources.ApplyResources(this.lbY, "lbY");
            this.lbY.BackColor = System.Drawing.Color.Black;
            this.lbY.ForeColor = System.Drawing.Color.Silver;
            this.lbY.Name = "lbY";
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuItemSaveAsDXF,
            this.menuItemSaveAsImage,
            this.menuItemLayersSeparator,
            this.menuItemLayers,
            this.menuItemRotateSeparator,
            this.menuItemRotate,
            this.menuItemSmoothing,
            this.menuItemZoom,
            this.menuItemReset,
            this.menuItemCustomSeparator});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            resources.ApplyResources(this.contextMenuStrip1, "contextMenuStrip1");
            this.contextMenuStrip1.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip1_Opening);
            // 
            // menuItemSaveAsDXF
            // 
            this.menuItemSaveAsDXF.Name = "menuItemSaveAsDXF";
            resources.ApplyResources(this.menuItemSaveAsDXF, "menuItemSaveAsDXF");
            this.menuItemSaveAsDXF.Click += new System.EventHandler(this.menuItemSaveAsDXF_Click);
            // 
            // menuItemSaveAsImage
            // 
            this.menuItemSaveAsImage.Name = "menuItemSaveAsImage";
            resources.ApplyResources(this.menuItemSaveAsImage, "menuItemSaveAsImage");
            this.menuItemSaveAsImage.Click += new System.EventHandler(this.menuItemSaveAsImage_Click);
            // 
            // menuItemLayersSeparator
            // 
            this.menuItemLayersSeparator.Name = "menuItemLayersSeparator";
            resources.ApplyResources(this.menuItemLayersSeparator, "menuItemLayersSeparator");
            // 
            // menuItemLayers
            // 
            this.menuItemLayers.Name = "menuItemLayers";
            resources.ApplyResources(this.menuItemLayers, "menuItemLayers");
            this.menuItemLayers.Click += new System.EventHandler(this.menuItemLayers_Click);
            // 
            // menuItemRotateSeparator
            // 
            this.menuItemRotateSeparator.Name = "menuItemRotateSeparator";
            resources.ApplyResources(this.menuItemRotateSeparator, "menuItemRotateSeparator");
            // 
            // menuItemRotate
            // 
            this.menuItemRotate.Name = "menuItemRotate";
            resources.ApplyResources(this.menuItemRotate, "menuItemRotate");
            this.menuItemRotate.Click += new System.EventHandler(this.menuItemRotate_Click);
            // 
            // menuItemSmoothing
            // 
            this.menuItemSmoothing.Name = "menuItemSmoothing";
            resources.ApplyResources(this.menuItemSmoothing, "menuItemSmoothing");
            this.menuItemSmoothing.Click += new System.EventHandler(this.menuItemSmoothing_Click);
            // 
            // menuItemZoom
            // 
            this.menuItemZoom.Name = "menuItemZoom";
            resources.ApplyResources(this.menuItemZoom, "menuItemZoom");
            this.menuItemZoom.Click += new System.EventHandler(this.menuItemZoom_Click);
            // 
            // menuItemReset
            // 
            this.menuItemReset.Name = "menuItemReset";
            resources.ApplyResources(this.menuItemReset, "menuItemReset");
            this.menuItemReset.Click += new System.EventHandler(this.menuItemReset_Click);
            // 
            // menuItemCustomSeparator
            // 
            this.menuItemCustomSeparator.Name = "menuItemCustomSeparator";
            resources.ApplyResources(this.menuItemCustomSeparator, "menuItemCustomSeparator");
            // 
            // RenderControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.Black;
            this.ContextMenuStrip = this.contextMenuStrip1;
            this.Controls.Add(this.lbY);
            this.Controls.Add(this.lbX);
            this.Controls.Add(this.btnZoomOut);
            this.Controls.Add(this.btnZoomIn);
            this.Controls.Add(this.btnReset);
            this.Controls.Add(this.btnDown);
            this.Controls.Add(this.btnRight);
            this.Controls.Add(this.btnLeft);
            this.Controls.Add(this.btnUp);
            this.Name = "RenderControl";
            this.Load += new System.EventHandler(this.RenderControl_Load);
            this.DoubleClick += new System.EventHandler(this.RenderControl_DoubleClick);
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.RenderControl_MouseDown);
            this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.RenderControl_MouseMove);
            this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.RenderControl_MouseUp);
            this.MouseWheel += new System.Windows.Forms.MouseEventHandler(this.RenderControl_MouseWheel);
            this.contextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Paints the background of the control.
        /// </summary>
        /// <param name="pe">A PaintEventArgs that contains information about the control to paint.</param>
        protected override void OnPaintBackground(PaintEventArgs pe)
        {
            // all background painting is done in OnPaint
        }

        /// <summary>
        /// Raises the Paint event.
        /// </summary>
        /// <param name="pe">A PaintEventArgs that contains information about the control to paint.</param>
        protected override void OnPaint(PaintEventArgs pe)
        {
            // Determine whether to read backbuffer or create a backbuffer
            Redraw(pe.Graphics);
            // Redraw creates the surface whenever it is missing, so it is non-null here; the
            // buffer is copied unscaled at the top-left.
            pe.Graphics.DrawImage(surface, 0, 0);
        }

        private void RenderControl_Load(object sender, EventArgs e)
        {
            // From now on PreFilterMessage sees key messages for every window on this UI thread,
            // not only while the control has focus.
            Application.AddMessageFilter(this);
        }

        private void RenderControl_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                // The labels hold the last cursor position in drawing units from MouseMove; before
                // the first paint with containers they cannot be parsed, and the catch then drops
                // the double-click silently. Both ToString and float.Parse use the current
                // culture, so the round trip matches.
                float mouseRelativeX = float.Parse(lbX.Text);
                float mouseRelativeY = float.Parse(lbY.Text);

                if (OnDoubleClick != null)
                {
                    OnDoubleClick(mouseRelativeX, mouseRelativeY);
                }
            }
            catch
            { }
        }

        private void RenderControl_MouseWheel(object sender, MouseEventArgs e)
        {
            // Wheel zoom only works in zoom mode; events reported past the right or bottom edge
            // are ignored.
            if (this.bZoom)
            {
                if (e.X < this.Width && e.Y < this.Height)
                {
                    // A standard wheel notch has Delta 120, so one notch forward gives factor
                    // 0.12: Zoom × 1.12; one notch back gives Zoom × 0.88, floored at 0.5.
                    double ZoomFactor = e.Delta * 0.001;

                    if (bMouseZoom)
                    {
                        ZoomHelper(1 + ZoomFactor, e.X, e.Y);
                    }
                    else
                    {
                        this.Zoom *= 1 + ZoomFactor;
                        if (this.Zoom < 0.5) this.Zoom = 0.5f;
                    }
                }
            }
        }
        private void RenderControl_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // While the middle button is held in zoom mode, the offset is the committed offset
            // plus the drag distance. Example: committed (0, 0), press at (100, 100), move to
            // (130, 80) gives OffsetX 30 and OffsetY 20, Y being flipped because screen Y grows
            // downward while drawing Y grows upward.
            if (this.bMiddleDown)
            {
                if (this.bZoom)
                {
                    OffsetX = this.m_oPointMouseUp.X + (e.X - this.m_oPointMouseDown.X);
                    OffsetY = this.m_oPointMouseUp.Y - (e.Y - this.m_oPointMouseDown.Y);
                }
            }

            if (m_oRenderParams != null)
            {
                if (e.X < this.Width && e.Y < this.Height)
                {
                    // Requires render params from a paint; the labels are updated even when they
                    // are hidden.
                    UpdateMouserealPos(m_oRenderParams, e.X, e.Y);
                    this.lbX.Text = m_oPointMouseReal.X.ToString();
                    this.lbY.Text = m_oPointMouseReal.Y.ToString();
                }
            }
        }

        /// <summary>
        /// Converts a pixel position to drawing units. Example with origin (0, 0), side margin 10
        /// and 2 pixels per unit: pixel X 110 gives (110 - 10) / 2 = 50. For Y with canvas height
        /// 600 and top margin 10: pixel Y 490 gives -(490 - 600 + 10) / 2 = 50, counting up from
        /// the bottom.
        /// </summary>
        private void UpdateMouserealPos(RenderParams oRP, float X, float Y)
        {
            m_oPointMouseReal.X = oPointOrigin.X + (X - oRP.MarginPixelsSide) / oRP.PixelsPerUnitOfMeasurment;
            m_oPointMouseReal.Y = oPointOrigin.Y - (Y - oRP.TotalCanvasHeight + oRP.MarginPixelsTop) / oRP.PixelsPerUnitOfMeasurment;
        }
        /// <summary>
        /// Handles three things in order: committing a middle-button pan, a left-button drag-out
        /// DXF export, and left-click selection. bLeftDown is cleared only at the end because both
        /// later steps read it.
        /// </summary>
        private void RenderControl_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (e.Button == System.Windows.Forms.MouseButtons.Middle)
            {
                if (this.bZoom)
                {
                    // Commits the drag with the same formula MouseMove uses, so the next drag
                    // starts from the current view.
                    m_oPointMouseUp = new Point(m_oPointMouseUp.X + (e.X - m_oPointMouseDown.X),
                                                m_oPointMouseUp.Y - (e.Y - m_oPointMouseDown.Y));
                    this.bMiddleDown = false;
                }
            }

            // if drag and drop is enabled
            RenderParams oRP;
            if (this.bEnableDragDrop)
            {
                if (bLeftDown == true)
                {

                    // Mouse capture keeps delivering MouseUp after the pointer leaves the control,
                    // so a release at or beyond an edge counts as dragging the drawing out.
                    if (e.X >= this.Width || e.Y >= this.Height ||
                        e.X <= 0 || e.Y <= 0)
                    {
                        try
                        {
                            // draw a dxf in the assembly folder
                            DrawDXF.RenderDXF theDXFDrawer = new DrawDXF.RenderDXF(this.oPrimeContainers);
                            // Export options come from the current properties; the VD branch below
                            // overrides two of them.
                            theDXFDrawer.SaveLayerInfo = bExportDXFLayerInfo;
                            theDXFDrawer.ExportDimensionLine = this.bExportDimensionLine;
                            theDXFDrawer.PCasLayer = this.bPCasLayer;
                            theDXFDrawer.ExportPolylineAsLineArcs = this.bExportPolylineAsLineArcs;
                            string asm = "";
                            asm = typeof(RenderControl).Assembly.Location;
                            // The temp file is written next to this control's assembly and
                            // overwrites the file from any previous drag.
                            asm = System.IO.Path.GetDirectoryName(asm); // asm is local rendering project directory

                            if (this.sDragDropTempFileName.Length <= 0)
                            {
                                this.sDragDropTempFileName = "dragdrop.dxf";
                            }
                            string filePath = asm + "\\" + this.sDragDropTempFileName;
                            string[] arrFilePath = { filePath };
                            // In the VD path, holding Shift passes no layer list so all layers are
                            // exported; otherwise the visibility list filters them.
                            if (this.bUseVD)
                            {
                                theDXFDrawer.ExportPolylineAsLineArcs = false;
                                theDXFDrawer.SaveLayerInfo = false;		// save layer info was choking something, just turned it off
                                if ((ModifierKeys & Keys.Shift) != 0)
                                {
                                    theDXFDrawer.DrawVdDXF(filePath, null);
                                }
                                else
                                {
                                    theDXFDrawer.DrawVdDXF(filePath, this.oLayers);
                                }
                            }
                            else
                            {
                                string strTemp = "";
                                // Holding Shift exports every layer including hidden ones;
                                // otherwise only layers visible in oLayers are written.
                                if ((ModifierKeys & Keys.Shift) != 0)
                                {
                                    strTemp = theDXFDrawer.DrawPrimesDXF();
                                }
                                else
                                {
                                    strTemp = theDXFDrawer.DrawPrimesDXF(oLayers);
                                }

                                // write strTemp to file
                                System.IO.FileInfo fi = new System.IO.FileInfo(filePath);
                                // CreateText replaces any existing file of that name.
                                System.IO.StreamWriter sw = fi.CreateText();
                                sw.Write(strTemp);
                                sw.Close();

                            }

                            System.Windows.Forms.DataObject drgobject;
                            // A FileDrop object with a single path lets drop targets such as file
                            // windows receive the DXF as a file; DoDragDrop then runs the drag
                            // until it is dropped or cancelled.
                            drgobject = new System.Windows.Forms.DataObject(System.Windows.Forms.DataFormats.FileDrop, arrFilePath);
                            // drag and drop the data object
                            this.DoDragDrop(drgobject, System.Windows.Forms.DragDropEffects.All);

                        }
                        catch
                        {
                            //  file cannot be exported if it does not have permissions
                            //  or if it is currently open. Users reported problems with OOFolder.
                            MessageBox.Show(RenderControlResources.Strings.PleaseCloseTheExportedDrawingOrSaveItToANewLocation);
                        }
                    }
                }
            }


            // if a prime container was chosen
            oRP = m_oRenderParams;

            // Code to select the prime containers
            if (this.bLeftDown == true)
            {
                // Selection needs render params from a paint and hot select enabled.
                if (e.X < this.Width && e.Y < this.Height && oRP != null && !this.fDisableHotSelect)
                {
                    // With a positive rotation the click changes nothing and raises no events.
                    if (m_fRotationAngle > 0f)
                    {
                        // selecting a prime container inside a rotated render control is not supported
                    }
                    else
                    {
                        // Snapshot of the selection before the click, used at the end to tell
                        // whether anything changed.
                        HashSet<Guid> lastSelectedItems = new HashSet<Guid>(m_alHotID);
                        // reset if not mulit-select

                        if (this.bMultiSelect)
                        {
                            //check if ctrl key is pressed
                            if ((ModifierKeys & Keys.Control) == 0)
                            {
                                // In multi-select a click without Ctrl starts over, so it replaces
                                // both the ID and the layer selection.
                                alHotLCList.Clear();
                                m_alHotID.Clear();

                            }
                            else if (m_alHotID.Count > 0 && oLCHot != null && alHotLCList.Count <= 0)
                            {
                                // A Ctrl-click with IDs selected but no layer picks yet seeds the
                                // list with the layer drawn hot, so the previous pick is kept
                                // alongside the new one.
                                alHotLCList.Add(oLCHot);
                            }
                        }

                        PrimeContainer oPCSelected = null;
                        LayerContainer oLC = null;
                        PrimeContainer oLCParent = null;
                        System.Guid ChosenID = Guid.Empty;
                        // track mouse click
                        float OneUnit = 1.0f / oRP.PixelsPerUnitOfMeasurment;
                        // Click position in drawing units measured from the bottom edge. Example:
                        // 4 pixels per unit, side margin 10, origin (0, 0), click X 50 gives (50 -
                        // 10) / 4 = 10.
                        float X = (e.X - oRP.MarginPixelsSide) * OneUnit;
                        float Y = (this.Height - e.Y - oRP.MarginPixelsTop) * OneUnit;
                        X += oRP.Origin.X;
                        Y += oRP.Origin.Y;

                        if (oPrimeContainers != null)
                        {

                            // Whole-container mode: the best matching container's ID is chosen; a
                            // click that matches nothing leaves ChosenID as Guid.Empty. In layer
                            // mode oPCSelected still holds this match, and that decides which
                            // children are added later.
                            if (!this.bHotLayerSelectable)
                            {
                                // Get the correct prime container
                                oPCSelected = oPrimeContainers.FindBestMatch(new System.Drawing.PointF(X, Y), true);
                                if (oPCSelected != null)
                                {
                                    ChosenID = oPCSelected.ID;
                                }
                            }
                            else
                            {
                                oLC = null;
                                // Get the correct prime container

                                oPCSelected = oPrimeContainers.FindBestMatch(new PointF(X, Y), true);
                                if (oPCSelected != null)
                                {


                                    // Tests the best container's layers in order and takes the
                                    // first visible one whose primes lie within CloseTolerance of
                                    // the click; the test uses raw pixel coordinates together with
                                    // the render params. A layer without a matching LayerTag
                                    // counts as visible.
                                    for (int i = 0; i < oPCSelected.oLayers.Count; i++)
                                    {
                                        LayerContainer oCheckLC = (LayerContainer)oPCSelected.oLayers[i];
                                        bool bResult = true;
                                        foreach (LayerTag lt in this.oLayers)
                                        {
                                            if (lt.sName == oCheckLC.sLayerName)
                                            {
                                                bResult = lt.fVisible;
                                                break;
                                            }
                                        }


                                        if ((bResult == true) &&
                                            PrimeHelper.IsPointOnPrimes(new PointF(e.X, e.Y), oCheckLC.oPrimes, oRP, this.fCloseTolerance))
                                        {
                                            ChosenID = oCheckLC.oLayerID;
                                            oLCParent = oPCSelected;
                                            oLC = oCheckLC;
                                            break;
                                        }

                                    }
                                }

                                // if it is not a hot layer then, get the parent
                                if (oLC == null)
                                {
                                    oLC = null;
                                    // Falls back to scanning every selectable container; break
                                    // ends only the layer loop, so a later container with a hit
                                    // overwrites the match and the last hit in list order wins.
                                    foreach (PrimeContainer pc in oPrimeContainers)
                                    {
                                        if (pc.Selectable)
                                        {
                                            for (int i = 0; i < pc.oLayers.Count; i++)
                                            {
                                                LayerContainer oCheckLC = (LayerContainer)pc.oLayers[i];
                                                bool bResult = true;
                                                foreach (LayerTag lt in this.oLayers)
                                                {
                                                    if (lt.sName == oCheckLC.sLayerName)
                                                    {
                                                        bResult = lt.fVisible;
                                                        break;
                                                    }
                                                }


                                                if ((bResult == true) &&
                                                    PrimeHelper.IsPointOnPrimes(new PointF(e.X, e.Y), oCheckLC.oPrimes, oRP, this.fCloseTolerance))
                                                {
                                                    ChosenID = oCheckLC.oLayerID;
                                                    oLCParent = pc;
                                                    oLC = oCheckLC;

                                                    break;
                                                }
                                            }
                                        }

                                    }
                                }

                                //add or remove the item from the alHotLCList
                                if (this.bMultiSelect && oLC != null)
                                {
                                    // Layer multi-select toggles: clicking a picked layer removes
                                    // it and clears ChosenID, otherwise the layer is appended.
                                    bool isDeSelected = false;
                                    for (int i = 0; i < alHotLCList.Count; i++)
                                    {
                                        if (((LayerContainer)alHotLCList[i]).oLayerID.Equals(oLC.oLayerID))
                                        {
                                            alHotLCList.RemoveAt(i);
                                            // stop if one match
                                            ChosenID = Guid.Empty;
                                            isDeSelected = true;
                                            break;
                                        }
                                    }

                                    if (!isDeSelected)
                                    {
                                        alHotLCList.Add(oLC);
                                    }
                                }

                            }
                        }

                        // wasSelected separates adding from removing below; it is false for a
                        // fresh ID.
                        bool wasSelected = this.m_alHotID.Contains(ChosenID);
                        bool selectionValid = true;

                        List<Guid> AdditionalItemsToSelect = null;
                        // Without a subscriber the click is always accepted and no extra IDs are
                        // added.
                        if (this.BeforeSelectedOrUnselectedImage != null)
                        {
                            selectionValid = this.BeforeSelectedOrUnselectedImage(ChosenID, wasSelected, (ModifierKeys & Keys.Control) != 0, out AdditionalItemsToSelect);
                        }

                        if (selectionValid)
                        {
                            if (!wasSelected)
                            {
                                // Multi-select add: extra IDs from the handler first, then the
                                // clicked ID (not yet present since wasSelected is false), then
                                // the IDs of the clicked container's children, or of the primes of
                                // the clicked layer when no container matched.
                                if (this.MultiSelect)
                                {
                                    if (AdditionalItemsToSelect != null)
                                    {
                                        foreach (Guid id in AdditionalItemsToSelect)
                                        {
                                            if (!this.m_alHotID.Contains(id)) { this.m_alHotID.Add(id); }
                                        }
                                    }
                                    this.m_alHotID.Add(ChosenID);
                                    if (oPCSelected != null)
                                    {
                                        // add the children
                                        foreach (System.Guid id in PrimeContainer.GetPrimeContainerIDs(oPCSelected.Children))
                                        {
                                            if (!m_alHotID.Contains(id))
                                            {
                                                m_alHotID.Add(id);
                                            }
                                        }
                                    }
                                    else if (oLC != null)
                                    {
                                        // add the children
                                        foreach (System.Guid id in PrimeContainer.GetPrimeContainerIDs(oLC.oPrimes))
                                        {
                                            if (!m_alHotID.Contains(id))
                                            {
                                                m_alHotID.Add(id);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    // Single-select puts the clicked ID first so SelectedImageID
                                    // returns it, then appends the handler's extra IDs without
                                    // duplicates.
                                    this.m_alHotID.Clear();
                                    this.m_alHotID.Add(ChosenID);

                                    if (AdditionalItemsToSelect != null)
                                    {
                                        foreach (Guid id in AdditionalItemsToSelect)
                                        {
                                            if (!this.m_alHotID.Contains(id)) { this.m_alHotID.Add(id); }
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // Re-clicking a selected item only deselects in multi-select, and
                                // not while its parent container (or the layer's parent) is also
                                // selected, so a child cannot be dropped alone from a selected
                                // parent. In single-select nothing changes.
                                if (this.MultiSelect)
                                {
                                    if (oPCSelected != null && oPrimeContainers != null)
                                    {
                                        // get the parent info
                                        PrimeContainer oPC = PrimeContainerList.FindParentPrimeContainer(oPCSelected, oPrimeContainers);
                                        if (oPC != null)
                                        {
                                            if (!m_alHotID.Contains(oPC.ID))
                                            {
                                                m_alHotID.Remove(ChosenID);
                                            }
                                        }
                                        else
                                        {
                                            m_alHotID.Remove(ChosenID);
                                        }
                                    }
                                    else if (oLC != null && oPrimeContainers != null)
                                    {
                                        if (oLCParent != null)
                                        {
                                            if (!m_alHotID.Contains(oLCParent.ID))
                                            {
                                                m_alHotID.Remove(ChosenID);
                                            }
                                        }
                                        else
                                        {
                                            m_alHotID.Remove(ChosenID);
                                        }
                                    }
                                }
                            }

                            // Multi-select raises the events on every accepted click;
                            // single-select only when the set of IDs actually changed, so
                            // re-clicking the selected item is silent.
                            if (MultiSelect || !lastSelectedItems.SetEquals(m_alHotID))
                            {
                                this.Invalidate();

                                // call the Selected event handler
                                if (this.OnSelectedImage != null)
                                {
                                    this.OnSelectedImage(this);
                                }
                                // Listeners get a copy, so changing it does not alter the
                                // control's selection.
                                List<Guid> SelectedImages = new List<System.Guid>();
                                SelectedImages.AddRange(this.m_alHotID);
                                if (this.OnSelectedImages != null)
                                {
                                    this.OnSelectedImages(SelectedImages, ChosenID);
                                }
                            }


                        }

                    }
                }
            }

            // Cleared last because the drag-out and selection steps above both check it.
            if (e.Button == System.Windows.Forms.MouseButtons.Left)
            {
                this.bLeftDown = false;
            }
        }

        private void RenderControl_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // A middle press only starts panning in zoom mode; the left flag is what MouseUp uses
            // to tell a real left-button release.
            if (e.Button == System.Windows.Forms.MouseButtons.Middle)
            {
                if (this.bZoom)
                {
                    this.bMiddleDown = true;
                    m_oPointMouseDown = new Point(e.X, e.Y);
                }
            }
            if (e.Button == System.Windows.Forms.MouseButtons.Left)
            {
                this.bLeftDown = true;
            }
        }

        private void contextMenuStrip1_Opening(object sender, CancelEventArgs e)
        {
            // check to see if cannot render dxf because it is rotated
            if (m_fRotationAngle > 0f)
            {
                // Export is turned off for positive rotation angles and back on otherwise,
                // re-evaluated each time the menu opens.
                this.menuItemSaveAsDXF.Enabled = false;
            }
            else
            {
                this.menuItemSaveAsDXF.Enabled = true;
            }

            // check if images are allowed to be rotated
            if (IsRotationAllowed())
            {
                // Shown only when rotation is allowed globally and by every container.
                this.menuItemRotate.Visible = true;
            }
            else
            {
                this.menuItemRotate.Visible = false;
            }

            // Custom items are rebuilt on every opening so they match the current selection and
            // properties.
            this.ReloadCustomMenuItems();
        }

        /// <summary>
        /// Reloads the custom menu items so other programs can change the item set.
        /// </summary>
        private void ReloadCustomMenuItems()
        {
            this.ReloadCustomMenuItems(this.GetCustomMenuOptions());
        }

        /// <summary>
        /// Replaces the previous custom items with one menu item per source, in source order, after
        /// the custom separator.
        /// </summary>
        private void ReloadCustomMenuItems(RenderControlCustomMenuItem[] SourceMenuItems)
        {
            //clear out the old links
            foreach (ToolStripMenuItem CustomMenuItem in this.CustomMenuItems)
            {
                // Handlers are removed and items disposed before the tracking list is cleared, so
                // old items keep nothing alive and leave no duplicate entries in the menu.
                CustomMenuItem.Click -= CustomMenuItem_Click;
                this.contextMenuStrip1.Items.Remove(CustomMenuItem);
                CustomMenuItem.Dispose();
            }

            this.CustomMenuItems.Clear();

            foreach (var Source in SourceMenuItems)
            {
                ToolStripMenuItem CustomMenuItem = new ToolStripMenuItem();
                CustomMenuItem.Name = Source.ID;
                CustomMenuItem.Text = Source.Name;
                // The source object travels in Tag so the click handler can pass it on unchanged.
                CustomMenuItem.Tag = Source;
                CustomMenuItem.Click += new System.EventHandler(this.CustomMenuItem_Click);
                //insert them at the end of the menu strip
                this.CustomMenuItems.Add(CustomMenuItem);
                this.contextMenuStrip1.Items.Add(CustomMenuItem);
            }

            //make the items visible if needed
            if (this.CustomMenuItems.Count > 0)
            {
                // The separator is shown only when at least one custom item follows it.
                this.menuItemCustomSeparator.Visible = true;
            }
            else
            {
                this.menuItemCustomSeparator.Visible = false;
            }

            // Raised after every rebuild, even when the item set is the same as before.
            this.OnCustomMenuItemsReloaded();
        }


        /// <summary>
        /// Gets the options for the custom menu depending on current properties.
        /// </summary>
        /// <returns>A set of menu items.</returns>
        private RenderControlCustomMenuItem[] GetCustomMenuOptions()
        {
            List<RenderControlCustomMenuItem> Retval = new List<RenderControlCustomMenuItem>();

            //COPY grille shape
            if (this.GrilleCopyMirrorOptionVisible && this.SelectedImageID != System.Guid.Empty && this.SelectedImageIDs.Count == 1)
            {
                // Offered only when the option is enabled and exactly one non-empty ID is
                // selected.
                Retval.Add(new RenderControlCustomMenuItem("CopyMirrorGrille", RenderControlResources.Strings.CopyMirrorGrilleMenuItemText, RenderControlCustomMenuItemStandardActions.CopyMirrorGrilles));
            }

            //Return the default options.
            return Retval.ToArray();
        }

        private void menuItemLayers_Click(object sender, System.EventArgs e)
        {
            // The dialog receives oLayers by reference, so it may edit the tags or replace the
            // list itself.
            using (FormLayers FormLayers = new FormLayers(ref oLayers))
            {
                // LayersChanged repaints while the dialog is still open; the dialog and its
                // handler go away when the using block ends.
                FormLayers.LayersChanged += this.Invalidate;
                FormLayers.ShowDialog();
            }

            this.Invalidate();
        }

        private void menuItemSaveAsImage_Click(object sender, System.EventArgs e)
        {
            // check for a valid prime container
            if (this.oPrimeContainers != null)
            {


                // File dialogs can change the process's current directory, and the Images folder
                // lookup and other relative paths depend on it, so it is saved here and restored
                // at the end.
                string strTemp = System.IO.Directory.GetCurrentDirectory();
                // save the image
                DialogResult result;

                bool fShowDimensions;
                bool fBlackOnWhite;

                using (FormImageOptions frmIO = new FormImageOptions())
                {
                    // The options dialog starts from the control's black-on-white and dimension
                    // state and reports the user's choices back.
                    frmIO.BlackAndWhite = this.fBlackOnWhite;
                    frmIO.DimensionLines = !this.bHideDimensions;
                    frmIO.Initialize();

                    result = frmIO.ShowDialog();
                    fShowDimensions = frmIO.DimensionLines;
                    fBlackOnWhite = frmIO.BlackAndWhite;
                }

                if (result == System.Windows.Forms.DialogResult.OK)
                {
                    string fileName;
                    int FilterIndex;

                    using (System.Windows.Forms.SaveFileDialog saveFileDialog1 = new System.Windows.Forms.SaveFileDialog())
                    {
                        saveFileDialog1.InitialDirectory = ".";
                        // The filter index chosen below decides the image format; index 5 ("All
                        // files") saves as BMP.
                        saveFileDialog1.Filter = "BMP files (*.bmp)|*.bmp|JPG files (*.jpg)|*.jpg|PNG files (*.png)|*.png|TIFF files (*.tif)|*.tif|All files (*.*)|*.*";
                        saveFileDialog1.FilterIndex = 1;
                        saveFileDialog1.OverwritePrompt = true;


                        result = saveFileDialog1.ShowDialog();

                        FilterIndex = saveFileDialog1.FilterIndex;
                        fileName = saveFileDialog1.FileName;
                    }

                    if (result == System.Windows.Forms.DialogResult.OK)
                    {
                        // The saved image is always 256x256 pixels with a margin of 20,
                        // independent of the control's size.
                        using (Bitmap bmp = new Bitmap(256, 256))
                        using (Graphics graphToSave = Graphics.FromImage(bmp))
                        {
                            // set up  the render function
                            RenderDrawing theRenderDrawing = new RenderDrawing();
                            theRenderDrawing.RemoveLeadingSpace = this.fRemoveLeadingSpace;
                            theRenderDrawing.PrimeContainers = this.oPrimeContainers;
                            // BlackOnWhite takes the control's field, while the dialog's
                            // black-and-white choice is passed as WireOnly and on to DrawOnMe.
                            theRenderDrawing.BlackOnWhite = this.fBlackOnWhite;
                            theRenderDrawing.HideDimensions = !fShowDimensions;
                            theRenderDrawing.HideTextPrimes = this.fHideTextPrimes;
                            theRenderDrawing.WireOnly = fBlackOnWhite;
                            theRenderDrawing.Margin = 20;
                            theRenderDrawing.LayerVisibility = this.oLayers;
                            // render the graphics
                            theRenderDrawing.DrawOnMe(graphToSave, bmp.Width, bmp.Height, true, theRenderDrawing.WireOnly);

                            switch (FilterIndex)
                            {
                                case 1:
                                    bmp.Save(fileName, ImageFormat.Bmp);
                                    break;
                                case 2:
                                    bmp.Save(fileName, ImageFormat.Jpeg);
                                    break;
                                case 3:
                                    bmp.Save(fileName, ImageFormat.Png);
                                    break;
                                case 4:
                                    bmp.Save(fileName, ImageFormat.Tiff);
                                    break;
                                case 5:
                                    bmp.Save(fileName, ImageFormat.Bmp);
                                    break;
                            }
                        }
                    }


                }
                // re-set the directory
                System.IO.Directory.SetCurrentDirectory(strTemp);
            }
        }

        private void menuItemSaveAsDXF_Click(object sender, System.EventArgs e)
        {
            try
            {
                // The whole export sits inside one catch, so a failure in the dialogs, the writer
                // or either event handler shows the same message.
                if (this.oPrimeContainers != null)
                {

                    // Created even without a before-handler so AfterDXFGeneration always receives
                    // an info object; containers and layers are attached only when a
                    // before-handler exists.
                    DXFGenerationInfo info = new DXFGenerationInfo();
                    if (this.BeforeDXFGeneration != null)
                    {
                        info.PrimeContainers = this.oPrimeContainers;
                        info.VisibilityLayers = this.oLayers;
                        this.BeforeDXFGeneration(info);
                    }

                    if (!info.SkipStandardDXFGeneration)
                    {

                        string strTemp = System.IO.Directory.GetCurrentDirectory();
                        // save the dxf image
                        using (System.Windows.Forms.SaveFileDialog saveFileDialog1 = new System.Windows.Forms.SaveFileDialog())
                        {
                            saveFileDialog1.InitialDirectory = ".";
                            saveFileDialog1.Filter = "DXF files (*.dxf)|*.dxf|All files (*.*)|*.*";
                            saveFileDialog1.FilterIndex = 1;
                            saveFileDialog1.OverwritePrompt = true;

                            if (saveFileDialog1.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                            {
                                // The VD path writes straight to the chosen file name with the
                                // layer list; only PCasLayer is applied there.
                                if (this.bUseVD)
                                {
                                    DrawDXF.RenderDXF theDXFDrawer = new DrawDXF.RenderDXF(this.oPrimeContainers);
                                    theDXFDrawer.PCasLayer = this.bPCasLayer;
                                    theDXFDrawer.DrawVdDXF(saveFileDialog1.FileName, this.oLayers);
                                }
                                else
                                {

                                    // OpenFile creates or overwrites the chosen file.
                                    using (Stream myStream = saveFileDialog1.OpenFile())
                                    {
                                        if (myStream != null)
                                        {
                                            // export the dxf file
                                            DrawDXF.RenderDXF theDXFDrawer = new DrawDXF.RenderDXF(this.oPrimeContainers);
                                            theDXFDrawer.SaveLayerInfo = this.bExportDXFLayerInfo;
                                            theDXFDrawer.ExportDimensionLine = this.bExportDimensionLine;
                                            theDXFDrawer.PCasLayer = this.bPCasLayer;
                                            theDXFDrawer.ExportPolylineAsLineArcs = this.bExportPolylineAsLineArcs;
                                            // When every layer is visible, or there are none, the
                                            // unfiltered export is used; one hidden layer switches
                                            // to the filtered export.
                                            bool fAllVisible = true;
                                            for (int i = 0; i < oLayers.Count; i++)
                                            {
                                                if (((LayerTag)oLayers[i]).fVisible == false)
                                                {
                                                    fAllVisible = false;
                                                    break;
                                                }
                                            }

                                            string strjunkDXF_Del = "";
                                            if (fAllVisible)
                                            {
                                                strjunkDXF_Del = theDXFDrawer.DrawPrimesDXF();
                                            }
                                            else
                                            {
                                                strjunkDXF_Del = theDXFDrawer.DrawPrimesDXF(oLayers);
                                            }


                                            // Disposing the writer also closes myStream; the
                                            // following Close has no further effect.
                                            using (StreamWriter sw = new StreamWriter(myStream))
                                            {
                                                sw.Write(strjunkDXF_Del);
                                                sw.Close();
                                            }


                                            myStream.Close();
                                        }
                                    }
                                }
                            }
                        }
                        // set the directory back
                        System.IO.Directory.SetCurrentDirectory(strTemp);
                    }

                    // Runs after the standard export or after a skip requested by the
                    // before-handler.
                    if (this.AfterDXFGeneration != null)
                    {
                        this.AfterDXFGeneration(info);
                    }
                }
            }
            catch
            {
                MessageBox.Show(RenderControlResources.Strings.ErrorSavingDXFFileCheckIfTheFileIsCurrentlyOpened);
            }
        }
        private void menuItemSmoothing_Click(object sender, System.EventArgs e)
        {
            // Redraw reads the check mark, so flipping it is what changes smoothing on the next
            // rebuild.
            this.fUseSmoothing = !this.fUseSmoothing;
            this.menuItemSmoothing.Checked = this.fUseSmoothing;
            this.Invalidate();
        }

        /// <summary>
        /// False when rotation is disabled or no containers are loaded; otherwise the AND of every
        /// container's AllowRotation, so an empty list gives true.
        /// </summary>
        private bool IsRotationAllowed()
        {
            bool Retval = false;

            // Can be overridden to disable.
            if (this.m_bAllowRotation)
            {
                if (this.oPrimeContainers != null)
                {
                    Retval = true;
                    foreach (PrimeContainer oPC in oPrimeContainers)
                    {
                        Retval &= oPC.AllowRotation;
                    }
                }
            }

            return Retval;
        }

        /// <summary>
        /// Union of every container's valid angles, de-duplicated by value (boxed floats compare by
        /// value through Equals) and sorted ascending; empty when no containers are loaded.
        /// </summary>
        private ArrayList CalculateValidRotationAngles()
        {
            ArrayList Retval = new ArrayList();

            if (this.oPrimeContainers != null)
            {
                foreach (PrimeContainer oPC in oPrimeContainers)
                {
                    foreach (float angle in oPC.ValidRotationAngles)
                    {
                        if (!Retval.Contains(angle))
                        {
                            Retval.Add(angle);
                        }
                    }
                }
            }

            // sort
            Retval.Sort();

            return Retval;

        }

        private void menuItemRotate_Click(object sender, System.EventArgs e)
        {
            using (FormRotationAngle oRADialog = new FormRotationAngle())
            {
                // set the valid rotation angles
                oRADialog.ValidRotationAngles = CalculateValidRotationAngles();
                // The dialog starts at the current angle and offers only angles some container
                // accepts.
                oRADialog.RotationAngle = m_fRotationAngle;
                oRADialog.ShowDialog(this);

                if (oRADialog.DialogResult == System.Windows.Forms.DialogResult.OK)
                {
                    // Applied to every container and announced to listeners only when the dialog
                    // returns OK.
                    float RotationAngle = oRADialog.RotationAngle;	// in degress
                    this.SetRotationAngle(RotationAngle);

                    // call the onImageRotated event handler
                    if (this.OnImageRotation != null)
                    {
                        this.OnImageRotation(RotationAngle);
                    }
                }
            }
        }

        public void ResetImage()
        {
            // Each property setter repaints; the pan anchors are reset too so the next drag starts
            // from the centre view.
            this.Zoom = 1;
            this.OffsetX = 0;
            this.OffsetY = 0;
            this.m_oPointMouseDown = new Point(0, 0);
            this.m_oPointMouseUp = new Point(0, 0);
        }

        private void menuItemReset_Click(object sender, System.EventArgs e)
        {
            ResetImage();

        }
        private void btnUp_Click(object sender, System.EventArgs e)
        {
            // Positive OffsetY moves the view the same way as dragging upward; each button click
            // moves 10, twice the Shift+arrow step.
            this.OffsetY += 10;
        }

        private void btnLeft_Click(object sender, System.EventArgs e)
        {
            this.OffsetX -= 10;
        }

        private void btnRight_Click(object sender, System.EventArgs e)
        {
            this.OffsetX += 10;
        }

        private void btnDown_Click(object sender, System.EventArgs e)
        {
            this.OffsetY -= 10;
        }

        private void btnZoomIn_Click(object sender, System.EventArgs e)
        {

            // With mouse zoom the control's centre stays fixed and the step is 15%; otherwise Zoom
            // grows by 5% with no upper limit.
            if (bMouseZoom)
            {
                ZoomHelper(1.15, (this.Width) / 2, (this.Height) / 2);
            }
            else
            {
                this.Zoom *= 1.05;
            }
        }

        private void btnZoomOut_Click(object sender, System.EventArgs e)
        {
            if (bMouseZoom)
            {
                ZoomHelper(.85, (this.Width) / 2, (this.Height) / 2);
            }
            else
            {
                this.Zoom *= 0.95;
                // Floored at 0.4, while the wheel and keyboard paths floor at 0.5.
                if (this.Zoom < 0.4) this.Zoom = 0.4;
            }
        }

        private void btnReset_Click(object sender, System.EventArgs e)
        {
            ResetImage();
        }

        private void menuItemZoom_Click(object sender, System.EventArgs e)
        {
            // switch from zoom to no zoom and vice versa
            this.bZoom = !bZoom;
            // Navigation buttons and the reset item are shown only in zoom mode; leaving zoom mode
            // keeps the current Zoom and offsets.
            this.menuItemZoom.Checked = this.bZoom;
            this.menuItemReset.Visible = this.bZoom;
            this.btnUp.Visible = this.bZoom;
            this.btnLeft.Visible = this.bZoom;
            this.btnRight.Visible = this.bZoom;
            this.btnDown.Visible = this.bZoom;
            this.btnReset.Visible = this.bZoom;
            this.btnZoomIn.Visible = this.bZoom;
            this.btnZoomOut.Visible = this.bZoom;


        }

        public bool PreFilterMessage(ref System.Windows.Forms.Message m)
        {
            // Acts only in zoom mode with Shift held; returning false lets every message continue
            // to its window.
            if (bZoom)
            {
                if ((ModifierKeys & Keys.Shift) != 0)
                {
                    // The low 16 bits of WParam carry the virtual-key code; Keys.Add and
                    // Keys.Subtract are the numeric keypad plus and minus keys.
                    Keys key = (Keys)((int)m.WParam & 65535);
                    // Example: Shift with keypad plus without mouse zoom multiplies Zoom by 1.05;
                    // Shift with an arrow key pans by 5.
                    if (m.Msg == WM_KEYDOWN)
                    {
                        if (key == Keys.Subtract)
                        {
                            if (bMouseZoom)
                            {
                                ZoomHelper(.85, (this.Width) / 2, (this.Height) / 2);
                            }
                            else
                            {
                                this.Zoom *= 0.95;
                                if (this.Zoom < 0.5) this.Zoom = 0.5f;
                            }
                        }
                        else if (key == Keys.Add)
                        {
                            if (bMouseZoom)
                            {
                                ZoomHelper(1.15, (this.Width) / 2, (this.Height) / 2);
                            }
                            else
                            {
                                this.Zoom *= 1.05;
                            }
                        }
                        else if (key == Keys.Up)
                        {
                            this.OffsetY += 5;
                        }
                        else if (key == Keys.Down)
                        {
                            this.OffsetY -= 5;
                        }
                        else if (key == Keys.Left)
                        {
                            this.OffsetX -= 5;
                        }
                        else if (key == Keys.Right)
                        {
                            this.OffsetX += 5;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Zooms while keeping the drawing point under (X, Y) on the same pixel: it records that
        /// point's unit position before zooming, rescales with the new zoom, measures where the
        /// same pixel now lands, and shifts the offset by the difference in new pixels. It reads
        /// m_oRenderParams, which exists only after a paint with containers.
        /// </summary>
        private void ZoomHelper(double dZoomMultiplier, float X, float Y)
        {
            // Unit position relative to the margin and without the origin, taken from the scale
            // still in effect before zooming.
            float fMouseRelativeX = (X - m_oRenderParams.MarginPixelsSide) / m_oRenderParams.PixelsPerUnitOfMeasurment;
            float fMouseRelativeY = (-(Y - m_oRenderParams.TotalCanvasHeight + m_oRenderParams.MarginPixelsTop) / m_oRenderParams.PixelsPerUnitOfMeasurment);

            this.Zoom *= dZoomMultiplier;
            // Any product below 0.6 is set to 0.5 and the offsets are left unchanged.
            if (this.Zoom < 0.6) { this.Zoom = 0.5f; return; }

            // Same arguments Redraw uses, so this scale matches what the next paint will draw.
            RenderParams oRP = new RenderHelper().CalculateScale(
                TotalWidth,
                TotalHeight,
                (float)this.Width,
                this.Height,
                Convert.ToInt32(Margin),
                oPointOrigin,
                fBlackOnWhite,
                fWireOnly,
                menuItemSmoothing.Checked,
                m_dZoom,
                m_dOffsetX,
                m_dOffsetY
                );

            UpdateMouserealPos(oRP, X, Y);

            // Example with origin (0, 0): the point was 50 units across before zooming and the
            // same pixel now maps to 45 units at 4 pixels per unit, so OffsetX = anchor + (45 -
            // 50) × 4 = anchor - 20. The Y line subtracts a negated term, which adds the
            // difference.
            OffsetX = m_oPointMouseUp.X + (m_oPointMouseReal.X - fMouseRelativeX) * oRP.PixelsPerUnitOfMeasurment;
            OffsetY = m_oPointMouseUp.Y - -(m_oPointMouseReal.Y - fMouseRelativeY) * oRP.PixelsPerUnitOfMeasurment;

            // The new offset becomes the pan anchor, truncated to whole pixels, so a later middle
            // drag continues from the zoomed view.
            m_oPointMouseUp.X = (int)this.OffsetX;
            m_oPointMouseUp.Y = (int)this.OffsetY;


        }
        private void CustomMenuItem_Click(object sender, EventArgs e)
        {
            //Fire the custom menu item selected process.
            ToolStripMenuItem Source = (ToolStripMenuItem)sender;
            // Items without a Tag raise nothing; items built by ReloadCustomMenuItems always carry
            // their source.
            if (Source != null && Source.Tag != null)
            {
                this.OnCustomMenuItemClicked((RenderControlCustomMenuItem)Source.Tag);
            }
        }


        /// <summary>
        /// Raised when the custom menu items are updated.
        /// </summary>
        protected virtual void OnCustomMenuItemsReloaded()
        {
            // Protected virtual raiser, so a derived control can react to reloads before or
            // instead of the event.
            if (this.CustomMenuItemsReloaded != null)
            {
                this.CustomMenuItemsReloaded(this, new System.EventArgs());
            }
        }

        /// <summary>
        /// Wraps the clicked item's source in event arguments for subscribers.
        /// </summary>
        protected virtual void OnCustomMenuItemClicked(RenderControlCustomMenuItem CustomMenuItem)
        {
            if (this.CustomMenuItemClicked != null)
            {
                this.CustomMenuItemClicked(this, new CustomMenuItemClickedEventArgs(CustomMenuItem));
            }
        }

        /// <summary>
        /// Called by the GrilleCopyMirrorOptionVisible setter only when the value changes.
        /// </summary>
        protected virtual void OnGrilleCopyMirrorOptionVisibilityChanged()
        {
            if (this.GrilleCopyMirrorOptionVisibilityChanged != null)
            {
                this.GrilleCopyMirrorOptionVisibilityChanged(this, new System.EventArgs());
            }
        }

    }
}
