/*
 * Holds a set of prime containers (items grouped into containers and named layers) and draws them
 * onto a System.Drawing Graphics or bitmap scaled to a canvas. Assigning PrimeContainers runs
 * ProcessPrimeContainers once, which clones the input, zeroes the start point, puts TopOrder
 * containers last, and records the total extent, origin and layer tags that later drawing calls
 * read. Drawing builds RenderParams through RenderHelper.CalculateScale. GetPrimesForDrawing then
 * yields an ordered list of primes with hot flags, with glass layers after the other layers of
 * each container, and DrawMe draws them either as 3D meshes or prime by prime. When every
 * container shares one positive rotation angle, the primes are drawn unrotated to a temporary
 * bitmap, and RotateImage paints that bitmap turned onto the target. Flags such as ZeroStartPoint,
 * RemoveLeadingSpace, HideDimensions and HideTextPrimes must be set before PrimeContainers is
 * assigned, because the setter reads them then.
 */
#nullable disable
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Windows;
using System.Xml.Serialization;
using System.Drawing;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Collections;
using DorroTo.RenderControl.Primes;
using System.Windows.Documents;
using Color = System.Drawing.Color;
using Point = System.Drawing.Point;
using Image = System.Drawing.Image;
using Size = System.Drawing.Size;

namespace DorroTo.RenderControl
{
    public class RenderDrawing
    {
        /// <summary>
        /// Passed to ProcessPrimeContainers only when PrimeContainers is assigned, so changing it
        /// later has no effect until the containers are assigned again.
        /// </summary>
        private bool zeroStartPoint = true;
        /// <summary>
        /// Used only by the bitmap-returning DrawOnMe overload; the ImagePPI setter keeps it
        /// positive.
        /// </summary>
        private int m_iImagePPI = 72;

        /// <summary>
        /// LayerTag list that serves as the default visibility list when a draw call passes no
        /// layers. Each assignment of PrimeContainers replaces it.
        /// </summary>
        private ArrayList m_oLayers;
        /// <summary>
        /// Null until PrimeContainers is first given a non-null list; every draw path reads it.
        /// </summary>
        private PrimeContainerList m_oPrimeContainers;
        /// <summary>
        /// Top-left of the union of container limits, as computed by ProcessPrimeContainers;
        /// CalculateScale uses it to place the drawing.
        /// </summary>
        private PointF m_oPointOrigin;
        /// <summary>
        /// Width of the union of container limits; it is the model-side size that CalculateScale
        /// and CalculateCanvasSize map to the canvas.
        /// </summary>
        private float m_fTotalWidth;
        private float m_fTotalHeight;
        /// <summary>
        /// Passed to CalculateScale. CalculateMissingCanvasSize adds it to both sides of a derived
        /// canvas dimension.
        /// </summary>
        private int m_iMargin;

        /// <summary>
        /// Read when PrimeContainers is assigned, not at draw time.
        /// </summary>
        private bool m_bRemoveLeadingSpace;
        private bool m_bWireOnly;
        private bool m_bBlackOnWhite;
        private bool m_bHideTextPrimes;
        private bool m_bHideDimensions;
        private bool m_ShowInvisibleLayers;
        /// <summary>
        /// Zoom and the two offsets are passed to CalculateScale in CreateRenderParams. DrawOnMe
        /// also passes the offsets to RotateImage to shift the rotated image.
        /// </summary>
        private double m_dZoom;
        private double m_dOffsetX;
        private double m_dOffsetY;
        private bool m_bIncludeInvisibleLayersLimit;
        /// <summary>
        /// IDs of the hot items, passed as hotID to DrawMe. SetActiveImageItems keeps it free of
        /// duplicates.
        /// </summary>
        private List<Guid> m_alHotID;
        /// <summary>
        /// Shared cache attached to every RenderParams that CreateRenderParams builds;
        /// UseDirect3DCache sets it.
        /// </summary>
        private Direct3DUtilitiesCache m_oDirect3DCache;

        /// <summary>
        /// Sets drawing defaults only. No containers exist until PrimeContainers is assigned.
        /// </summary>
        public RenderDrawing()
        {
            m_oLayers = new ArrayList();
            m_oPointOrigin = new PointF(0, 0);
            m_alHotID = new List<Guid>();
            m_iMargin = 10;
            m_bRemoveLeadingSpace = false;
            m_bWireOnly = false;
            m_bBlackOnWhite = false;
            m_bHideTextPrimes = false;
            m_bHideDimensions = false;
            m_bIncludeInvisibleLayersLimit = false;
            m_dZoom = 1;
            m_dOffsetX = 0;
            m_dOffsetY = 0;
        }

        public bool ShowInvisibleLayers
        {
            get { return m_ShowInvisibleLayers; }
            set { m_ShowInvisibleLayers = value; }
        }

        /// <summary>
        /// Assigning PrimeContainers replaces this list, so a custom visibility list must be set
        /// after the containers.
        /// </summary>
        public ArrayList LayerVisibility
        {
            get { return m_oLayers; }
            set { m_oLayers = value; }
        }

        public double Zoom
        {
            get { return m_dZoom; }
            set { m_dZoom = value; }
        }

        public double OffsetX
        {
            get { return m_dOffsetX; }
            set { m_dOffsetX = value; }
        }

        public double OffsetY
        {
            get { return m_dOffsetY; }
            set { m_dOffsetY = value; }
        }

        /// <summary>
        /// Set to true when using 2D drawing to hide the text primes.
        /// </summary>
        public bool HideTextPrimes
        {
            get { return m_bHideTextPrimes; }
            set { m_bHideTextPrimes = value; }
        }

        /// <summary>
        /// Read both when PrimeContainers is assigned (passed on to the start-point zeroing) and at
        /// draw time by CreateBitmapFromPrimes and DrawOnMe.
        /// </summary>
        public bool HideDimensions
        {
            get { return m_bHideDimensions; }
            set { m_bHideDimensions = value; }
        }

        public bool ZeroStartPoint
        {
            get { return zeroStartPoint; }
            set { zeroStartPoint = value; }
        }

        /// <summary>
        /// When true, the extent starts from the first container's limits. When false, it is
        /// unioned with an empty rectangle at 0,0, which pulls the origin in. For example, a single
        /// container with limits at (50,30) size 100x40 gives width 150, height 70 and origin (0,0)
        /// when false, but 100x40 with origin (50,30) when true.
        /// </summary>
        public bool RemoveLeadingSpace
        {
            get { return m_bRemoveLeadingSpace; }
            set { m_bRemoveLeadingSpace = value; }
        }

        public bool WireOnly
        {
            get { return m_bWireOnly; }
            set { m_bWireOnly = value; }
        }

        public bool BlackOnWhite
        {
            get { return m_bBlackOnWhite; }
            set { m_bBlackOnWhite = value; }
        }

        [Obsolete("This flag is no longer respected and always operates as if it were false.", false)]
        public bool IncludeInvisibleLayersLimit
        {
            get
            {
                return m_bIncludeInvisibleLayersLimit;
            }
            set
            {
                m_bIncludeInvisibleLayersLimit = value;
            }
        }

        /// <summary>
        /// Margin in pixels, read by CreateRenderParams and CalculateCanvasSize at call time.
        /// </summary>
        public int Margin
        {
            get { return m_iMargin; }
            set { m_iMargin = value; }
        }

        /// <summary>
        /// Returns the live list, so a caller that changes it changes which items draw as hot.
        /// </summary>
        public List<Guid> SelectedImageIDs
        {
            get
            {
                return m_alHotID;
            }
        }

        /// <summary>
        /// Clears the list first and then adds each ID once. For example, input {a, b, a} leaves
        /// {a, b}. A null argument throws from the foreach after the list has already been cleared.
        /// </summary>
        public void SetActiveImageItems(List<Guid> WindowIDS)
        {
            m_alHotID.Clear();
            foreach (Guid oID in WindowIDS)
            {
                if (!m_alHotID.Contains(oID))
                {
                    m_alHotID.Add(oID);
                }
            }
        }

        /// <summary>
        /// The pixels per inch for image generation (for 3-D renderings).
        /// </summary>
        public int ImagePPI
        {
            get { return m_iImagePPI; }
            set
            {
                // Zero or negative values fall back to 72 rather than being rejected.
                if (value > 0)
                {
                    m_iImagePPI = value;
                }
                else
                {
                    m_iImagePPI = 72; // Default to 72.
                }
            }
        }
        /// <summary>
        /// PrimeContainers needs to be cloned and zero point.
        /// </summary>
        public ArrayList PrimeContainers
        {
            // Returns the processed list, not the list that was assigned.
            get { return m_oPrimeContainers; }
            set
            {
                // Assigning null is ignored, and the previously processed containers stay in
                // place.
                if (value != null)
                {
                    // Each container is replaced by its GetClone result before zeroing and
                    // ordering. This step also overwrites the total width and height, the origin
                    // and the layer tags, and it discards any earlier LayerVisibility list.
                    m_oPrimeContainers = ProcessPrimeContainers(value, true, zeroStartPoint, HideDimensions, HideTextPrimes, false, RemoveLeadingSpace, out m_fTotalWidth, out m_fTotalHeight, out m_oPointOrigin, out m_oLayers);
                }
            }
        }

        /// <summary>
        /// When the caller passes null, creates a new cache and hands it back through the ref
        /// argument, so the same cache can be passed to other instances. A non-null cache that is
        /// not a Direct3DUtilitiesCache throws on the cast.
        /// </summary>
        public void UseDirect3DCache(ref IDisposable cache)
        {
            if (cache == null)
            {
                cache = new Direct3DUtilitiesCache();
            }

            m_oDirect3DCache = (Direct3DUtilitiesCache)cache;
        }
         
        public bool DrawOnMe(Graphics grph, int CanvasWidth, int CanvasHeight, bool ReverseColor, bool WireFrame, Color BackgroundColor)
        {
            // Draws with the instance's layer tags and no copied render settings.
            return DrawOnMe(grph, CanvasWidth, CanvasHeight, ReverseColor, WireFrame, BackgroundColor, null);
        }

        /// <summary>
        /// This is used by Invoice to draw the HPGL.
        /// It should achieve that same size as the design rendering to canvasSize.
        /// </summary>
        /// <param name="grph"></param>
        /// <param name="CanvasWidth"></param>
        /// <param name="CanvasHeight"></param>
        /// <param name="ReverseColor"></param>
        /// <param name="WireFrame"></param>
        /// <param name="BackgroundColor"></param>
        /// <returns></returns>
        public bool DrawOnMe(Graphics grph, int CanvasWidth, int CanvasHeight, bool ReverseColor, bool WireFrame, Color BackgroundColor, ArrayList oLayers)
        {
            return DrawOnMe(grph, CanvasWidth, CanvasHeight, ReverseColor, WireFrame, BackgroundColor, oLayers, null);
        }

        /// <summary>
        /// This is used by Invoice to draw the HPGL.
        /// It should achieve that same size as the design rendering to canvasSize.
        /// </summary>
        /// <param name="grph"></param>
        /// <param name="CanvasWidth"></param>
        /// <param name="CanvasHeight"></param>
        /// <param name="ReverseColor"></param>
        /// <param name="WireFrame"></param>
        /// <param name="BackgroundColor"></param>
        /// <returns></returns>
        public bool DrawOnMe(Graphics grph, int CanvasWidth, int CanvasHeight, bool ReverseColor, bool WireFrame, Color BackgroundColor, ArrayList oLayers, RenderParams CopyFromParams)
        {
            // Always returns true; the drawing itself is done by the Graphics-and-RenderParams
            // overload.
            RenderParams oRP = CreateRenderParams(CanvasWidth, CanvasHeight, ReverseColor, WireFrame, CopyFromParams);
            DrawOnMe(grph, oRP, BackgroundColor, oLayers);
            return true;
        }

        /// <summary>
        /// Builds the scale and placement for a canvas from the extent computed when
        /// PrimeContainers was assigned. When copyFromParams is given, its colors, opacity and
        /// caching settings are copied in and replace those taken from this instance.
        /// </summary>
        public RenderParams CreateRenderParams
            ( int canvasWidth
            , int canvasHeight
            , bool reverseColor
            , bool wireFrame
            , RenderParams copyFromParams
            )
        {
            float fCompensateForRectangleAroundRotatedImage = 0f;
            // The angle is written even when no rotation will happen: it is 0 for no containers,
            // and the first container's angle when angles differ. That value is what
            // CalculateScale receives as its compensation argument.
            CalculateRotationAngle(m_oPrimeContainers, ref fCompensateForRectangleAroundRotatedImage);
               
            RenderHelper render = new RenderHelper();
            RenderParams oRP = render.CalculateScale(m_fTotalWidth, m_fTotalHeight, canvasWidth, canvasHeight, m_iMargin, m_oPointOrigin, reverseColor, wireFrame, true, m_dZoom, m_dOffsetX, m_dOffsetY, fCompensateForRectangleAroundRotatedImage);
            oRP.Direct3DCache = m_oDirect3DCache;
            
            // A non-null ImageCache turns on intermediate image caching. Because this block runs
            // before copyFromParams is applied, copied parameters override both of these fields.
            if (this.ImageCache != null)
            {
                oRP.CacheIntermediateImages = true;
                oRP.ImageCache = this.ImageCache;
            }

            if (copyFromParams != null)
            {
                oRP.WindowFillOption = copyFromParams.WindowFillOption;
                oRP.WindowFillInnerColor = copyFromParams.WindowFillInnerColor;
                oRP.WindowFillOuterColor = copyFromParams.WindowFillOuterColor;
                oRP.BackgroundColor = copyFromParams.BackgroundColor;
                oRP.LineColorInsteadOfWhite = copyFromParams.LineColorInsteadOfWhite;
                oRP.HotColor = copyFromParams.HotColor;
                oRP.NotHotOpacity = copyFromParams.NotHotOpacity;
                oRP.WindowFillWithHotColor = copyFromParams.WindowFillWithHotColor;
                oRP.CacheIntermediateImages = copyFromParams.CacheIntermediateImages;
                oRP.ImageCache = copyFromParams.ImageCache;
            }

            return oRP;
        }

        /// <summary>
        /// Main drawing path. It clears the target, draws every prime with hot highlighting through
        /// DrawMe, and, if a common rotation applies, redraws the primes rotated in place of the
        /// first drawing.
        /// </summary>
        public void DrawOnMe(Graphics grph, RenderParams renderParams, Color backgroundColor, ArrayList visibleLayers)
        {
            // A null list means the layer tags collected when PrimeContainers was assigned.
            if (visibleLayers == null)
                visibleLayers = m_oLayers;

            float fAngle = 0f;
            bool bShouldRotateBitmapAfterDrawingPrimes = CalculateRotationAngle(m_oPrimeContainers, ref fAngle);

            grph.Clear(backgroundColor);

            LayerContainer oHotLC = null;
            // Hot-layer selection and multi-select are enabled, but the hot layer list is empty
            // and the found hot layer is not used afterwards.
            DrawMe(grph, m_oPrimeContainers, visibleLayers, renderParams, m_alHotID, out oHotLC, true, HideTextPrimes, HideDimensions, true, new ArrayList());
            
            // The rotated redraw uses CreateBitmapFromPrimes, which reads the instance's layer
            // tags rather than visibleLayers and draws no hot highlighting.
            if (bShouldRotateBitmapAfterDrawingPrimes)
            {
                // The temporary bitmap is one pixel larger in each direction than the canvas
                // totals in RenderParams.
                using (var oTempBmp = CreateBitmapFromPrimes(renderParams, renderParams.TotalCanvasWidth+1, renderParams.TotalCanvasHeight+1, backgroundColor))
                {
                    grph.Clear(backgroundColor);
                    // The blank bitmap that RotateImage returns is not used here.
                    RotateImage(this.m_oPrimeContainers, grph, oTempBmp,this.m_dOffsetX, this.m_dOffsetY).Dispose();
                }
            }
        }

        /// <summary>
        /// By default all layers are visible.
        /// </summary>
        /// <param name="grph"></param>
        /// <param name="CanvasWidth"></param>
        /// <param name="CanvasHeight"></param>
        /// <param name="WireFrame"></param>
        /// <param name="ReverseColor"></param>
        /// <returns></returns>
        public bool DrawOnMe(Graphics grph, int CanvasWidth, int CanvasHeight, bool ReverseColor, bool WireFrame)
        {
            // Uses a white background and the instance's layer tags.
            return DrawOnMe(grph, CanvasWidth, CanvasHeight, ReverseColor, WireFrame, Color.White);
        }

        /// <summary>
        /// Used by Invoice to allow for scaling.
        /// </summary>
        /// <param name="dScale">0.25 to 4.00</param>
        /// <param name="dUOM"></param>
        /// <returns></returns>
        public Bitmap DrawOnMe(bool ReverseColor, bool WireFrame, double dScale, double dUOM)
        {
            // CalculateScale fills these through its ref arguments with the bitmap size for the
            // given scale, unit of measure and ImagePPI.
            float fWidth = 0;
            int iHeight = 0;
            RenderHelper oRender = new RenderHelper();
            // The origin is forced to (0,0) here instead of the stored origin, and zoom and
            // offsets are not applied.
            RenderParams oRP = oRender.CalculateScale(m_fTotalWidth, m_fTotalHeight, ref fWidth, ref iHeight, m_iMargin, new PointF(0, 0), ReverseColor, WireFrame, true, dScale, dUOM, this.m_iImagePPI);
            // Convert.ToInt32 rounds the float width to the nearest integer, with halves going to
            // the even value, so 100.5 becomes 100. The caller owns and must dispose the returned
            // bitmap.
            Bitmap oBitmap = CreateBitmapFromPrimes(oRP, Convert.ToInt32(fWidth), iHeight, Color.White);

            float fAngle = 0f;
            if (CalculateRotationAngle(m_oPrimeContainers, ref fAngle))
            {
                using (Bitmap oSource = new Bitmap(oBitmap))
                using (Graphics g = System.Drawing.Graphics.FromImage(oBitmap))
                {
                    // Rotation reads from a copy and draws onto the cleared bitmap, within the
                    // same bounds.
                    g.Clear(Color.White);
                    // The returned bitmap is blank, so it is disposed at once; the rotated drawing
                    // lands on oBitmap through g.
                    RotateImage(m_oPrimeContainers, g, oSource).Dispose();
                }
            }

            return oBitmap;
        }

        /// <summary>
        /// Works out a canvas size that keeps the drawing's aspect ratio. A value of -1 marks the
        /// side to derive from the other side. When both sides are positive, the result fits inside
        /// the box. Other negative values become 0, and a 0 stays 0 because no branch matches it.
        /// </summary>
        public Size CalculateCanvasSize(int canvasWidthMax, int canvasHeightMax)
        {
            int canvasWidth = canvasWidthMax < 0 ? 0 : canvasWidthMax;
            int canvasHeight = canvasHeightMax < 0 ? 0 : canvasHeightMax;
            // Derive width from height. For example, with an extent of 200x100, margin 10 and
            // height 221: 221-1-20 = 200, then 200*200/100 = 400, then 400+1+20 = 421.
            if (canvasWidthMax == -1 && canvasHeightMax > 0)
            {
                canvasWidth = CalculateMissingCanvasSize(canvasHeightMax, m_fTotalHeight, m_fTotalWidth, this.m_iMargin);
            }
            else if (canvasWidthMax > 0 && canvasHeightMax == -1)
            {
                canvasHeight = CalculateMissingCanvasSize(canvasWidthMax, m_fTotalWidth, m_fTotalHeight, this.m_iMargin);
            }
            else if (canvasWidthMax > 0 && canvasHeightMax > 0)
            {
                // Tries the full width first and keeps it if the derived height fits. For example,
                // with an extent of 200x100, margin 10 and a 421x150 box, the derived height is
                // 221, which exceeds 150, so the width is derived from the height instead:
                // (150-21)*200/100+21 = 279.
                int missingCanvasWidth = CalculateMissingCanvasSize(canvasWidthMax, m_fTotalWidth, m_fTotalHeight, this.m_iMargin);
                if (missingCanvasWidth <= canvasHeightMax)
                    canvasHeight = missingCanvasWidth;
                else
                    canvasWidth = CalculateMissingCanvasSize(canvasHeightMax, m_fTotalHeight, m_fTotalWidth, this.m_iMargin);
            }

            return new Size(canvasWidth, canvasHeight);
        }

        private static int CalculateMissingCanvasSize(int providedCanvasSize, float providedPrimeSize, float missingPrimeSize, int margin)
        {
            // Takes away one pixel and the margin on both sides before scaling, then adds them
            // back on return.
            float remainingCanvasSize = providedCanvasSize - 1 - 2 * margin;
            float missingPrimeCanvasSize = missingPrimeSize * remainingCanvasSize / providedPrimeSize;
            // A zero provided size gives NaN or Infinity, and tiny results also fall back to 1, so
            // the derived side is never less than 2 plus both margins.
            if (float.IsNaN(missingPrimeCanvasSize) || float.IsInfinity(missingPrimeCanvasSize) || missingPrimeCanvasSize < 1)
                missingPrimeCanvasSize = 1;
            return Convert.ToInt32(missingPrimeCanvasSize) + 1 + 2 * margin;
        }

        /// <summary>
        /// Reports a rotation only when there is at least one container, all containers share the
        /// same angle and that angle is greater than 0. Angle receives the first container's angle,
        /// or 0 for a null or empty list, whatever the result. AllowRotation is collected but does
        /// not affect the result.
        /// </summary>
        public static bool CalculateRotationAngle(ArrayList PrimeContainers, ref float Angle)
        {
            float fAngle = 0f;
            bool bOnlySameAngles = true;
            bool bOnlyRotatingPrimeContainers = true;
            if (PrimeContainers != null && PrimeContainers.Count > 0)
            {
                fAngle = ((PrimeContainer)PrimeContainers[0]).RotationAngle;
                foreach (PrimeContainer oPC in PrimeContainers)
                {
                    bOnlySameAngles = bOnlySameAngles && (fAngle == oPC.RotationAngle);
                    bOnlyRotatingPrimeContainers = bOnlyRotatingPrimeContainers && oPC.AllowRotation;
                }
            }

            Angle = fAngle;
            return ((bOnlySameAngles) && (fAngle > 0));
        }

        /// <summary>
        /// Draws the primes into a bitmap of the given size and returns it as a frozen WPF
        /// BitmapImage. This changes several settings on this instance and leaves them changed
        /// after the call.
        /// </summary>
        public BitmapImage CreateBitmapImageFromPrimes(int Width, int Height, RenderParams RenderParams)
        {
            // Create bitmap image in memory.
            Bitmap oBitmap = new Bitmap(Width, Height);
            BitmapImage oBitmapImage = new BitmapImage();

            using (Graphics g = System.Drawing.Graphics.FromImage(oBitmap))
            {
                // These settings stay after the call. Margin, HideDimensions and HideTextPrimes
                // affect this drawing, while RemoveLeadingSpace only takes effect the next time
                // PrimeContainers is assigned.
                this.RemoveLeadingSpace = true;
                this.BlackOnWhite = false;
                this.HideDimensions = false;
                this.HideTextPrimes = false;
                this.WireOnly = false;
                this.Margin = 20;
                this.ShowInvisibleLayers = true;

                // Draws with ReverseColor on and a white background, copying colors and caching
                // from the given RenderParams when it is non-null.
                DrawOnMe(g, oBitmap.Width, oBitmap.Height, true, false, Color.White, null, RenderParams);
            }

            using (MemoryStream ms = new MemoryStream())
            {
                // The bitmap goes through a BMP-encoded memory stream, and the stream is rewound
                // so that BitmapImage reads it from the start.
                oBitmap.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp);
                ms.Seek(0, SeekOrigin.Begin);

                oBitmapImage.BeginInit();
                oBitmapImage.StreamSource = ms;
                // OnLoad makes EndInit read the whole stream at once, which is why the stream can
                // be disposed when the using block ends.
                oBitmapImage.CacheOption = BitmapCacheOption.OnLoad;
                oBitmapImage.EndInit();
                // Freezing makes the image read-only, so it can be used from threads other than
                // the one that created it.
                oBitmapImage.Freeze();
            }

            return oBitmapImage;
        }




        #region Support Routines

        /// <summary>
        /// Draws the primes directly, without hot highlighting, using the instance's hide flags and
        /// layer tags. With no containers, the bitmap is returned without being cleared.
        /// </summary>
        private Bitmap CreateBitmapFromPrimes(RenderParams oRP, int Width, int Height, Color BackgroundColor)
        {
            Bitmap oBitmap = new Bitmap(Width, Height);
            if (m_oPrimeContainers != null)
            {
                using (Graphics oGraphics = System.Drawing.Graphics.FromImage(oBitmap))
                {
                    oGraphics.Clear(BackgroundColor);
                    // Works one container at a time, so glass from one container is drawn before
                    // the next container's primes.
                    for (int iPC = 0; iPC < m_oPrimeContainers.Count; iPC++)
                    {
                        PrimeContainer oPC = m_oPrimeContainers[iPC];
                        for (int iPrime = 0; iPrime < oPC.oPrimes.Count; iPrime++)
                        {
                            IDrawItems oPrimeDraw = (IDrawItems)oPC.oPrimes[iPrime];
                            // Container-level primes are drawn first and are not filtered by
                            // layer.
                            if (!m_bHideTextPrimes || !(oPrimeDraw is DrawText))
                            {
                                if (!m_bHideDimensions || !(oPrimeDraw is DrawDimensionLine))
                                {
                                    oPrimeDraw.DrawThisPrimeGraphics(oGraphics, oRP, false);
                                }
                            }
                        }

                        // Every glass prime found in the container is kept and drawn after
                        // everything else, in the order found.
                        List<IDrawItems> oTopMostGlassPrimes = new List<IDrawItems>();
                        for (int iLP = 0; iLP < oPC.oLayers.Count; iLP++)
                        {
                            LayerContainer oLC = (LayerContainer)oPC.oLayers[iLP];
                            // A layer draws only when its tag is marked visible and the layer
                            // itself is not flagged Invisible. A layer name missing from the tags
                            // is treated as hidden.
                            if (IsLayerVisible(m_oLayers, oLC.sLayerName))
                            {
                                if (!oLC.Invisible)
                                {
                                    for (int iLayerPrime = 0; iLayerPrime < oLC.oPrimes.Count; iLayerPrime++)
                                    {
                                        IDrawItems oPrimeDrawUsingLC = (IDrawItems)oLC.oPrimes[iLayerPrime];
                                        if (!m_bHideTextPrimes || !(oPrimeDrawUsingLC is DrawText))
                                        {
                                            if (!m_bHideDimensions || !(oPrimeDrawUsingLC is DrawDimensionLine))
                                            {
                                                //the order of the painting is extremely crucial.
                                                //we are going to force paint order on glasses.  


                                                if (oLC.sLayerName == "Glass" || oLC.sLayerName == "Top Glass" || oLC.sLayerName == "Bottom Glass")
                                                {
                                                    oTopMostGlassPrimes.Add(oPrimeDrawUsingLC);
                                                }
                                                else
                                                {
                                                    oPrimeDrawUsingLC.DrawThisPrimeGraphics(oGraphics, oRP, false);
                                                }
                                            }
                                        }
                                    }
                                }
                            }

                        }
                        foreach (IDrawItems oTopMostGlassPrime in oTopMostGlassPrimes)
                        {
                            oTopMostGlassPrime.DrawThisPrimeGraphics(oGraphics, oRP, false);
                        }
                    }
                }
            }

            return oBitmap;
        }

        /// <summary>
        /// Convenience overload with no offset.
        /// </summary>
        public static Bitmap RotateImage(ArrayList oPrimeContainers, Graphics g, Image image)
        {
            return RotateImage(oPrimeContainers, g, image, 0, 0);
        }

        /// <summary>
        /// Paints image onto g turned by the common rotation angle, shifted by the offsets, and
        /// returns a new blank bitmap sized to the rotated bounds, which callers dispose. When
        /// there is no common positive angle, the input image is returned as is, cast to Bitmap.
        /// </summary>
        public static Bitmap RotateImage(ArrayList oPrimeContainers, Graphics g, Image image, double OffsetX, double OffsetY)
        {
            float fAngle = 0f;
            if (!CalculateRotationAngle(oPrimeContainers, ref fAngle))
            {
                return (Bitmap)image;
            }

            // This null check comes after the angle test, so a null image with no rotation is
            // returned as null rather than rejected.
            if (image == null)
            {
                throw new ArgumentNullException("image");
            }

            double dImageWidth = image.Width;
            double dImageHeight = image.Height;

            // The angle is stored in degrees; for example, 30 degrees becomes about 0.5236
            // radians.
            double dRadians = fAngle * Math.PI / 180;
            while (dRadians < 0)
            {
                dRadians += 2 * Math.PI;
            }

            double dCosMain, dSinMain, dCosOverlap, dSinOverlap;
            // The literal bounds, together with zero and Math.PI, split the angle into four
            // ranges. The first and third ranges measure the bounds with width along the main
            // direction, and the other two swap width and height.
            if (dRadians >= 0 && dRadians < 1.5707963267948966 || dRadians >= Math.PI && dRadians < 4.71238898038469)
            {
                dCosMain = Math.Abs(Math.Cos(dRadians)) * dImageWidth;
                dSinMain = Math.Abs(Math.Sin(dRadians)) * dImageWidth;
                dCosOverlap = Math.Abs(Math.Cos(dRadians)) * dImageHeight;
                dSinOverlap = Math.Abs(Math.Sin(dRadians)) * dImageHeight;
            }
            else
            {
                dCosMain = Math.Abs(Math.Sin(dRadians)) * dImageHeight;
                dSinMain = Math.Abs(Math.Cos(dRadians)) * dImageHeight;
                dCosOverlap = Math.Abs(Math.Sin(dRadians)) * dImageWidth;
                dSinOverlap = Math.Abs(Math.Cos(dRadians)) * dImageWidth;
            }

            // Bounding box of the turned image. For example, 100x50 at 30 degrees gives 86.6+25 =
            // 111.6 wide and 50+43.3 = 93.3 tall.
            double dWidthRotated = dCosMain + dSinOverlap;
            double dHeightRotated = dSinMain + dCosOverlap;

            // Half the growth is taken off each side, so the turned image stays centered on the
            // original. For 100x50 at 30 degrees this gives -5.8 and -21.65, which Math.Ceiling
            // turns into starts of -5 and -21 when there is no offset.
            double dDeltaW = (dImageWidth - dWidthRotated) / 2;
            double dDeltaH = (dImageHeight - dHeightRotated) / 2;

            int ixStart = (int)Math.Ceiling(dDeltaW + OffsetX);
            // OffsetY is subtracted while OffsetX is added, so a positive OffsetY moves the image
            // up.
            int iyStart = (int)Math.Ceiling(dDeltaH - OffsetY);

            int iWidthRotated = (int)Math.Ceiling(dWidthRotated);
            int iHeightRotated = (int)Math.Ceiling(dHeightRotated);

            Bitmap oBitmap = new Bitmap(iWidthRotated, iHeightRotated);

            Point[] oPoints;
            // Three destination points give the image's upper-left, upper-right and lower-left
            // corners. Graphics.DrawImage uses them as a parallelogram, which is how the rotation
            // is applied.
            if (dRadians >= 0 && dRadians < 1.5707963267948966)
                oPoints = new Point[] { new Point((int)dSinOverlap + ixStart, iyStart), new Point(iWidthRotated + ixStart, (int)dCosMain + iyStart), new Point(ixStart, (int)dSinMain + iyStart) };
            else if (dRadians >= 1.5707963267948966 && dRadians < Math.PI)
                oPoints = new Point[] { new Point(iWidthRotated + ixStart, (int)dCosMain + iyStart), new Point((int)dCosOverlap + ixStart, iHeightRotated + iyStart), new Point((int)dSinOverlap + ixStart, iyStart) };
            else if (dRadians >= Math.PI && dRadians < 4.71238898038469)
                oPoints = new Point[] { new Point((int)dCosOverlap + ixStart, iHeightRotated + iyStart), new Point(ixStart, (int)dSinMain + iyStart), new Point(iWidthRotated + ixStart, (int)dCosMain + iyStart) };
            else
                oPoints = new Point[] { new Point(ixStart, (int)dSinMain + iyStart), new Point((int)dSinOverlap + ixStart, iyStart), new Point((int)dCosOverlap + ixStart, iHeightRotated + iyStart) };
            g.DrawImage(image, oPoints);

            return oBitmap;
        }

        /// <summary>
        /// Matches the first LayerTag with this exact name. Each entry is cast to LayerTag, so any
        /// other object in the list throws.
        /// </summary>
        internal static bool HasLayer(ArrayList oAL, String sName)
        {
            bool Answer = false;

            foreach (object oLayerTag in oAL)
            {
                if (((LayerTag)oLayerTag).sName == sName)
                {
                    Answer = true;
                    break;
                }
            }
            return Answer;
        }

        /// <summary>  Returns true if the layer name is in the list of visible layers AND is visible.  Used to determine what primes to draw</summary>
        public static bool IsLayerVisible(ArrayList Layers, string sLayerName)
        {
            // A name that is not in the list counts as hidden. With duplicate names, the first
            // tag's visibility wins. A null list throws, which is why callers that pass null skip
            // this call.
            bool IsVisible = false;
            foreach (LayerTag oLayer in Layers)
            {
                if (oLayer.sName == sLayerName)
                {
                    IsVisible = oLayer.fVisible;
                    break;
                }
            }
            return IsVisible;
        }

        /// <summary>
        /// Returns false for a null container or when any container-level dimension line is
        /// excluded. Otherwise the first layer not flagged Invisible decides the result: false if
        /// it holds an excluded dimension line, true if not. Children are checked, recursively,
        /// only when every layer is Invisible.
        /// </summary>
        public static bool PrimeContainerVisible(PrimeContainer oPC, bool bIncludeDimensionLines)
        {
            if (oPC != null)
            {
                foreach (Object oPrimeObject in oPC.oPrimes)
                {
                    if (oPrimeObject is DrawDimensionLine && (!bIncludeDimensionLines))
                    {
                        return false;
                    }
                }
                foreach (LayerContainer oLC in oPC.oLayers)
                {
                    if (!oLC.Invisible)
                    {
                        foreach (Object oPrimeObject in oLC.oPrimes)
                        {
                            if (oPrimeObject is DrawDimensionLine && (!bIncludeDimensionLines))
                            {
                                return false;
                            }
                        }
                        return true;
                    }
                }

                foreach (object oChild in oPC.Children)
                {
                    if (PrimeContainerVisible((PrimeContainer)oChild, bIncludeDimensionLines))
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Builds a copy from GetClone with its primes and layers rebuilt through the filters.
        /// Layers are recreated from the name alone and are dropped when nothing is left in them,
        /// and children are cleaned recursively. A null input gives a new empty container.
        /// </summary>
        public static PrimeContainer GetCleanPrimeContainer(PrimeContainer oPC, bool bIncludeInvisibleLines, bool bIncludeDimensionLines)
        {
            PrimeContainer oClean = new PrimeContainer();
            if (oPC != null)
            {
                oClean = oPC.GetClone();
                oClean.ClearPrimes();
                oClean.oLayers.Clear();
                foreach (Object oPrimeObject in oPC.oPrimes)
                {
                    // The non-short-circuit | only combines two bools here, so the prime is kept
                    // when it is not a dimension line or when dimension lines are included.
                    if (!(oPrimeObject is DrawDimensionLine) | bIncludeDimensionLines)
                    {
                        oClean.AddPrime((IDrawItems)oPrimeObject);
                    }
                }
                foreach (LayerContainer oLayerObject in oPC.oLayers)
                {
                    LayerContainer oLC = new LayerContainer(oLayerObject.sLayerName);
                    if (!oLayerObject.Invisible | bIncludeInvisibleLines)
                    {
                        foreach (Object oPrimeObject in oLayerObject.oPrimes)
                        {
                            if (!(oPrimeObject is DrawDimensionLine) | bIncludeDimensionLines)
                            {
                                oLC.AddPrime((IDrawItems)oPrimeObject);
                            }
                        }
                        if (oLC.oPrimes.Count > 0)
                        {
                            oClean.AddLayer(oLC);
                        }
                    }

                }
                foreach (PrimeContainer oChild in oPC.Children)
                {
                    oClean.Children.Add(GetCleanPrimeContainer(oChild, bIncludeInvisibleLines, bIncludeDimensionLines));
                }
            }
            return oClean;
        }



        /// <summary>
        /// Prepares the prime containers for rendering: optionally copies them, zeroes the start point,
        /// orders top-ordered containers last and collects the layer tags.
        /// </summary>
        public static PrimeContainerList ProcessPrimeContainers(ArrayList value, bool copyPrimeContainers, bool zeroStartPoint, bool hideDimensionsAndText, bool includeInvisibleLayersLimit, bool removeLeadingSpace, out float totalWidth, out float totalHeight, out PointF pointOrigin, out ArrayList layers)
        {
            // The single hide flag is passed for both dimensions and text.
            return ProcessPrimeContainers(value, copyPrimeContainers, zeroStartPoint, hideDimensionsAndText, hideDimensionsAndText, includeInvisibleLayersLimit, removeLeadingSpace, out totalWidth, out totalHeight, out pointOrigin, out layers);    
        }

        /// <summary>
        /// This is the new order to accommodate for top ordered prime containers
        /// </summary>
        internal static PrimeContainerList ProcessPrimeContainers(ArrayList value, bool copyPrimeContainers, bool zeroStartPoint, bool hideDimensions, bool hideText, bool includeInvisibleLayersLimit, bool removeLeadingSpace, out float totalWidth, out float totalHeight, out PointF pointOrigin, out ArrayList layers)
        {
            ArrayList arrPrimeContinersToUse;
            // With copying off, the caller's containers are zeroed and reordered in place.
            if (copyPrimeContainers)  // Required since we do the work on 3-D PrimeConatiners and then convert to 2-D primes.
            {
                arrPrimeContinersToUse = new ArrayList();
                foreach (PrimeContainer oPC in value)
                {
                    arrPrimeContinersToUse.Add(oPC.GetClone());
                }
            }
            else
            {
                arrPrimeContinersToUse = value;
            }

            if (zeroStartPoint)
            {
                DorroTo.RenderControl.Primes.PrimeHelper.ZeroStartPoint(arrPrimeContinersToUse, includeInvisibleLayersLimit, hideDimensions, hideText);
            }

            PrimeContainerList oOrderedPrimeContainers = new PrimeContainerList();
            // An empty rectangle at 0,0. When removeLeadingSpace is false it takes part in the
            // union, which pulls the extent out to include the origin.
            RectangleF rcLimits = new Rectangle(0, 0, 0, 0);
            if (removeLeadingSpace)
            {
                int i = 0;
                foreach (PrimeContainer poPC in arrPrimeContinersToUse)
                {
                    if (i == 0)
                        rcLimits = poPC.Limits;
                    else
                        rcLimits = RectangleF.Union(rcLimits, poPC.Limits);

                    ++i;
                    // Non-top containers are inserted at the front, and top-ordered ones are
                    // appended. For example, input A, B(top), C, D(top) builds [A], then [A,B],
                    // then [C,A,B], then [C,A,B,D], so non-top containers end in reverse order and
                    // top ones are drawn last.
                    int index = poPC.TopOrder ? oOrderedPrimeContainers.Count : 0;
                    oOrderedPrimeContainers.Insert(index, poPC);
                }
            }
            else
            {
                foreach (PrimeContainer oPC in arrPrimeContinersToUse)
                {
                    rcLimits = RectangleF.Union(rcLimits, oPC.Limits);

                    int index = oPC.TopOrder ? oOrderedPrimeContainers.Count : 0;
                    oOrderedPrimeContainers.Insert(index, oPC);
                }
            }

            totalWidth = rcLimits.Width;
            totalHeight = rcLimits.Height;
            pointOrigin = new PointF(rcLimits.Left, rcLimits.Top);

            // make sure we have all the layer tags.
            layers = new ArrayList();
            // Tags are collected in draw order, and the first visible occurrence of a name
            // supplies its display name. Layers flagged Invisible add no tag, so IsLayerVisible
            // later treats a name that is only ever Invisible as hidden.
            foreach (var p3DPrimeContainer in oOrderedPrimeContainers)
            {
                foreach (LayerContainer oLC in ((PrimeContainer)p3DPrimeContainer).oLayers)
                {
                    if (!HasLayer(layers, oLC.sLayerName))
                    {
                        if (!oLC.Invisible)
                        {
                            // Every collected tag starts out visible.
                            LayerTag oLayerTag = new LayerTag(oLC.sDisplayName, oLC.sLayerName, true);
                            layers.Add(oLayerTag);
                        }
                    }
                }
            }

            return oOrderedPrimeContainers;
        }


        /// <summary>
        /// Draws all selected primes onto buffer. It does nothing, and lcHot stays null, when
        /// renderParams is null or its pixels-per-unit is not positive.
        /// </summary>
        public static void DrawMe(Graphics buffer, PrimeContainerList primeContainers, ArrayList layers, RenderParams renderParams, List<Guid> hotID, out LayerContainer lcHot, bool hotLayerSelectable, bool hideTextPrimes, bool hideDimensions, bool multiSelect, ArrayList hotLCList)
        {
            lcHot = null;
            if (renderParams != null)
            {
                if (renderParams.PixelsPerUnitOfMeasurment > 0)
                {
                    // When the list reports 3D primes, only mesh primes are kept and they are
                    // drawn together by the mesh drawer. Otherwise each prime draws itself with
                    // its hot flag.
                    bool only3DPrimes = PrimeContainerList.Contains3DPrimes(primeContainers);
                    List<Tuple<IDrawItems, bool, PrimeContainer, LayerContainer>> primesToDraw = GetPrimesForDrawing(primeContainers, layers, hotID, out lcHot, hotLayerSelectable, hideTextPrimes, hideDimensions, multiSelect, hotLCList, only3DPrimes);

                    if (only3DPrimes)
                    {
                        Draw3DPrimes(buffer, primesToDraw, renderParams);
                    }
                    else
                    {
                        foreach (var primeToDraw in primesToDraw)
                        {
                            primeToDraw.Item1.DrawThisPrimeGraphics(buffer, renderParams, primeToDraw.Item2);
                        }
                    }
                }
            }
        }

        // In its own method so that DrawMe draws 2D primes where WPF (PresentationCore, which the meshes need) is absent.
        private static void Draw3DPrimes(Graphics buffer, List<Tuple<IDrawItems, bool, PrimeContainer, LayerContainer>> primesToDraw, RenderParams renderParams)
        {
            Draw3DMesh.Draw3DPrimesOnGraphics(buffer, primesToDraw, renderParams);
        }

        /// <summary>
        /// Returns true, meaning skip, for a null prime, a text prime when text is hidden, a
        /// dimension line when dimensions are hidden, or any non-mesh prime when only3DPrimes is
        /// set.
        /// </summary>
        private static bool HidePrime(IDrawItems prime, bool hideTextPrimes, bool hideDimensions, bool only3DPrimes)
        {
            if (prime != null)
            {
                if (!hideTextPrimes || !(prime is DrawText))
                {
                    if (!hideDimensions || !(prime is DrawDimensionLine))
                    {
                        return only3DPrimes && !(prime.PrimeType == PrimeTypes.Draw3DMesh);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Model-space bounds of one mesh, with its largest Z kept so that regions can be ordered
        /// front to back.
        /// </summary>
        internal class HitTestRegion
        {
            public double MinX;
            public double MaxX;
            public double MinY;
            public double MaxY;
            public double MaxZ;
            public Guid ID;

            public HitTestRegion(double MinX, double MaxX, double MinY, double MaxY, double MaxZ, Guid ID)
            {
                this.MinX = MinX;
                this.MaxX = MaxX;
                this.MinY = MinY;
                this.MaxY = MaxY;
                this.MaxZ = MaxZ;
                this.ID = ID;
            }
        }

        /// <summary>
        /// Returns one canvas rectangle for each mesh prime whose container ID is in unitIDs,
        /// front-most first. Every mesh point, including those of units not asked for, sets the
        /// overall extent, so the mapping matches the whole drawing as fitted inside the margins.
        /// </summary>
        public static List<Tuple<Guid, System.Drawing.Rectangle>> GetHitTestRegionsFor3DVisualizationDrawing(ArrayList primes, RenderParams renderParams, HashSet<Guid> unitIDs)
        {
            List<Tuple<Guid, System.Drawing.Rectangle>> hitTestRectangles = new List<Tuple<Guid, System.Drawing.Rectangle>>();

            PrimeContainerList primeContainers = new PrimeContainerList();
            foreach (PrimeContainer p in primes)
            {
                primeContainers.Add(p);
            }


            LayerContainer lcHot;
            // Layers are passed as null here. That works because only3DPrimes skips the layer
            // visibility test, and with an empty hot list the hot-layer search never runs.
            var primesToDraw = GetPrimesForDrawing(primeContainers, null, new List<Guid>(), out lcHot, false, false, false, false, null, true);

            double dMinX = double.MaxValue;
            double dMinY = double.MaxValue;
            double dMaxX = double.MinValue;
            double dMaxY = double.MinValue;
            List<HitTestRegion> positionValues = new List<HitTestRegion>();

            foreach (var primeToDraw in primesToDraw)
            {
                var primeContainer = primeToDraw.Item3;
                var layerContainer = primeToDraw.Item4;
                Guid unitID = primeContainer.ID;




                // Cast without a check; this relies on GetPrimesForDrawing having dropped every
                // prime whose type is not Draw3DMesh.
                Draw3DMesh oDrawMesh = (Draw3DMesh)primeToDraw.Item1;

                double dLayerMinX = double.MaxValue;
                double dLayerMaxX = double.MinValue;
                double dLayerMinY = double.MaxValue;
                double dLayerMaxY = double.MinValue;
                double dLayerMaxZ = double.MinValue;

                foreach (var point in oDrawMesh.Positions)
                {
                    double pointY = point.Y;

                    double pointX = point.X;

                    double pointZ = point.Z; // Do not need to reverse.

                    // Process the PrimeContainer's min and max XYZ values.
                    dMinX = Math.Min(pointX, dMinX);
                    dMinY = Math.Min(pointY, dMinY);
                    dMaxX = Math.Max(pointX, dMaxX);
                    dMaxY = Math.Max(pointY, dMaxY);

                    dLayerMinX = Math.Min(pointX, dLayerMinX);
                    dLayerMinY = Math.Min(pointY, dLayerMinY);

                    dLayerMaxX = Math.Max(pointX, dLayerMaxX);
                    dLayerMaxY = Math.Max(pointY, dLayerMaxY);
                    dLayerMaxZ = Math.Max(pointZ, dLayerMaxZ);
                }

                // Each mesh of a requested unit gets its own region, so one unit can produce
                // several rectangles.
                if (unitIDs.Contains(unitID))
                {
                    positionValues.Add(new HitTestRegion(dLayerMinX, dLayerMaxX, dLayerMinY, dLayerMaxY, dLayerMaxZ, unitID));
                }
            }


            // Calculate our canvas scale.
            if (dMinX != double.MaxValue)
            {
                double dCanvasWidth = renderParams.TotalCanvasWidth + 1,       // Add one because originally computed this way.
                       dCanvasHeight = renderParams.TotalCanvasHeight + 1,     // Add one because originally computed this way.
                       dMarginWidth = (float)renderParams.MarginPixelsSide,     // In pixels.
                       dMarginHeight = (float)renderParams.MarginPixelsTop,     // In pixels.
                       dCanvasDrawableWidth = dCanvasWidth - dMarginWidth * 2.0f,
                       dCanvasDrawableHeight = dCanvasHeight - dMarginHeight * 2.0f,
                       dPrimeWidth = dMaxX - dMinX,
                       dPrimeWidthTimesDrawableHeight = dPrimeWidth * dCanvasDrawableHeight,   // Multiply denominator by enumerator.
                       dPrimeHeight = dMaxY - dMinY,
                       dPrimeHeightTimesDrawableWidth = dPrimeHeight * dCanvasDrawableWidth;   // Multiply denominator by enumerator.

                // Center the drawing based on drawing aspect ratio and drawable canvas ratio. Do this by making the X or Y height
                // equal (depending on setting), to the drawing width, because those are the left/right/top/or/bottom canvas constraints
                // which we are filling.
                if (dPrimeWidthTimesDrawableHeight < dPrimeHeightTimesDrawableWidth) // Do X-over-Y ratios comparison for X scale.
                {
                    // In this case, the drawing is taller than wide, and we want it to fill the drawable height (within
                    // a margin), but the width of the drawing falls short calculably.
                    // As a result, we need to scale on the X (since it is the missing half).
                    double dNewPrimeDrawingWidth = dPrimeHeightTimesDrawableWidth / dCanvasDrawableHeight;
                    // For example, a 400x200 canvas with margins of 10 gives a drawable area of
                    // 380x180. For a 100x100 drawing, 100*180 < 100*380, so the width becomes
                    // 38000/180 = 211.1 and each side grows by 55.6. Both scales then come out at
                    // 1.8.
                    double btwResizeWidthScale = (dNewPrimeDrawingWidth - dPrimeWidth) / 2.0f; // Indicates half. Negate to flip direction.

                    // Set MaxX so that the right side can extend the distance of the above scale factor.
                    // Set MinX in the same vein, so that the left side can also extend.
                    dMaxX += btwResizeWidthScale;
                    dMinX -= btwResizeWidthScale;
                    dPrimeWidth = dNewPrimeDrawingWidth;

                }
                else if (dPrimeWidthTimesDrawableHeight > dPrimeHeightTimesDrawableWidth) // Do X-over-Y ratios comparison for Y scale.
                {
                    // In this case, the drawing is wider than tall, and we want it to fill the drawable width (within
                    // a margin), but the height of the drawing falls short calculably.
                    // As a result, we need to scale on the Y (since it is the missing half).
                    double dNewPrimeDrawingHeight = dPrimeWidthTimesDrawableHeight / dCanvasDrawableWidth;
                    double dOverallHeightResize = (dNewPrimeDrawingHeight - dPrimeHeight) / 2.0f; // Indicates half. Negate to flip direction.

                    // Set MaxY so that the top side can extend the distance of the above scale factor.
                    // Set MinY in the same vein, so that the bottom side can also extend.
                    dMaxY += dOverallHeightResize;
                    dMinY -= dOverallHeightResize;
                    dPrimeHeight = dNewPrimeDrawingHeight;
                }

                // Ordering by negated MaxZ puts the largest Z, taken as nearest, first in the
                // result.
                foreach (var region in positionValues.OrderBy(x => 0 - x.MaxZ))
                {
                    try
                    {
                        double numerLeft = region.MinX;
                        double numerRight = region.MaxX;
                        double numerTop = region.MinY;
                        double numerBottom = region.MaxY;

                        double testDrawingScaleX = dCanvasDrawableWidth / dPrimeWidth;
                        double testDrawingScaleY = dCanvasDrawableHeight / dPrimeHeight;



                        double canvasDrawableX = dMarginWidth + (numerLeft - dMinX) * testDrawingScaleX;
                        // The Y axis is flipped: the top of a rectangle is measured down from the
                        // largest model Y.
                        double canvasDrawableY = dMarginHeight + ((dMaxY - numerBottom) * testDrawingScaleY);

                        double rectWidth = (numerRight - numerLeft) * testDrawingScaleX;


                        int rectHeight = Convert.ToInt32(Math.Floor((numerBottom - numerTop) * testDrawingScaleY));

                        canvasDrawableX = Math.Round(canvasDrawableX);
                        canvasDrawableY = Math.Round(canvasDrawableY);
                        rectWidth = Math.Round(rectWidth);
                        var rectHeight2 = Math.Round((double)rectHeight);

                        int intX = Convert.ToInt32(canvasDrawableX);
                        int intY = Convert.ToInt32(canvasDrawableY);
                        int intWidth = Convert.ToInt32(rectWidth);
                        int intHeight = Convert.ToInt32(rectHeight2);

                        hitTestRectangles.Add(new Tuple<Guid, System.Drawing.Rectangle>
                            (
                            region.ID
                            ,
                            new System.Drawing.Rectangle
                            (
                            intX,
                            (int)intY,
                            intWidth,
                            intHeight
                            )
                            )
                            );

                    }
                    catch(OverflowException)
                    {

                    }
                }
            }



            return hitTestRectangles;
        }


        /// <summary>
        /// Builds the draw list as tuples of prime, hot flag, owning container and owning layer.
        /// The layer is null for container-level primes. Within each container, container-level
        /// primes come first, then visible non-glass layers, then glass layers.
        /// </summary>
        internal static List<Tuple<IDrawItems, bool, PrimeContainer, LayerContainer>> GetPrimesForDrawing(
            PrimeContainerList primeContainers, ArrayList layers, List<Guid> hotID,
            out LayerContainer lcHot, bool hotLayerSelectable, bool hideTextPrimes, bool hideDimensions, bool multiSelect, ArrayList hotLCList, bool only3DPrimes)
        {
            lcHot = null;
            List<Tuple<IDrawItems, bool, PrimeContainer, LayerContainer>> primesToDraw = new List<Tuple<IDrawItems, bool, PrimeContainer, LayerContainer>>();
            List<PrimeContainer> primeContainersHot = new List<PrimeContainer>();
            // Hot IDs are first matched against container IDs.
            if (hotID.Count > 0)
                primeContainersHot = primeContainers.FindByID(hotID);
            foreach (PrimeContainer oPC in primeContainers)
            {
                // When no container matches, the IDs are tried as layer IDs. lcHot ends up as the
                // last matching visible layer found; a layer is drawn hot only if it is lcHot at
                // the time its own container is processed.
                if (primeContainersHot.Count == 0 && hotID.Count > 0)
                {
                    if (hotLayerSelectable)
                    {
                        foreach (LayerContainer oLC in oPC.oLayers)
                        {
                            if (hotID.Contains(oLC.oLayerID))
                                if (IsLayerVisible(layers, oLC.sLayerName))
                                    if (!oLC.Invisible)
                                        lcHot = oLC;
                        }
                    }
                }
                foreach (IDrawItems oPrime in oPC.oPrimes)
                {
                    if (!HidePrime(oPrime, hideTextPrimes, hideDimensions, only3DPrimes))
                    {
                        // A container-level prime is hot when it belongs to one of the matched hot
                        // containers.
                        bool primeHot = primeContainersHot.Count > 0 && RenderControl.HasPrime(primeContainersHot, oPrime);
                        primesToDraw.Add(new Tuple<IDrawItems, bool, PrimeContainer, LayerContainer>(oPrime, primeHot, oPC, null));
                    }
                }

                List<LayerContainer> glassLayers = new List<LayerContainer>();

                //glasses are going to be the LAST to draw. We need to force them this way because otherwise we will lose the
                //appearance of the glass.
                foreach (LayerContainer oLC in oPC.oLayers)
                {
                    // In 3D mode, layer visibility tags are ignored and only the Invisible flag
                    // filters layers.
                    if (only3DPrimes || IsLayerVisible(layers, oLC.sLayerName))
                    {
                        if (!oLC.Invisible)
                        {
                            // the order of this drawing is extemely crucial.
                            if (RenderControl.IsGlassLayer(oLC))
                            {
                                glassLayers.Add(oLC);
                            }
                            else
                            {
                                bool LCHot = hotLayerSelectable && oLC == lcHot;
                                // hotLCList is read only when multiSelect is true, so it may be
                                // null otherwise.
                                LCHot = LCHot || (multiSelect && hotLCList.Contains(oLC));
                                LCHot = LCHot || primeContainersHot.Count > 0 && RenderControl.HasLayer(primeContainersHot, oLC);

                                foreach (IDrawItems oPrime in oLC.oPrimes)
                                {
                                    if (!HidePrime(oPrime, hideTextPrimes, hideDimensions, only3DPrimes))
                                    {
                                        primesToDraw.Add(new Tuple<IDrawItems, bool, PrimeContainer, LayerContainer>(oPrime, LCHot, oPC, oLC));
                                    }
                                }
                            }
                        }
                    }
                }

                // Glass layers are added after every other layer of the same container and get the
                // same three hot checks.
                foreach (LayerContainer oLC in glassLayers)
                {
                    bool LCHot = hotLayerSelectable && oLC == lcHot;
                    LCHot = LCHot || (multiSelect && hotLCList.Contains(oLC));
                    LCHot = LCHot || primeContainersHot.Count > 0 && RenderControl.HasLayer(primeContainersHot, oLC);

                    foreach (IDrawItems oPrime in oLC.oPrimes)
                    {
                        if (!HidePrime(oPrime, hideTextPrimes, hideDimensions, only3DPrimes))
                        {
                            primesToDraw.Add(new Tuple<IDrawItems, bool, PrimeContainer, LayerContainer>(oPrime, LCHot, oPC, oLC));
                        }
                    }
                }
            }
            return primesToDraw;
        }

        /// <summary>
        /// When set, CreateRenderParams turns on intermediate image caching with this cache.
        /// </summary>
        public IFenmeroDataCache ImageCache { get; set; }

        #endregion // Support Routines
    }
}
