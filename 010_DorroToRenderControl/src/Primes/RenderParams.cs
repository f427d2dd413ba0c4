using System;
using System.Drawing;
using System.Text;

namespace DorroTo.RenderControl.Primes
{

    /// <summary>
    /// Carries the drawing settings that the render code reads. Only the canvas geometry and the
    /// three flags come from the constructor, and every other visible setting gets a default there.
    /// </summary>
    public class RenderParams
    {
        /// <summary>
        /// Scale from model units to pixels. A value of 2 and a shape 500 units wide gives a shape
        /// 1000 pixels wide.
        /// </summary>
        public float PixelsPerUnitOfMeasurment;
        public float MarginPixelsSide;
        public float MarginPixelsTop;
        public int TotalCanvasHeight;
        public int TotalCanvasWidth;
        public PointF Origin;
        public bool BlackOnWhite;
        public bool WireOnly;
        public bool UseSmoothing;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public int primecounter;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public int d1pointcount;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public double d1tot;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public double d1y1;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public double d1y2;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public double d2y1;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public double d2y2;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public double d3y1;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public double d3y2;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public double dLx1;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public double dLx2;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public StringBuilder slpass = new StringBuilder("");
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public StringBuilder slpass2 = new StringBuilder("");
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public double slWidth;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public bool middleNinthPoints;
        /// <summary>
        /// The WebConfig feature for the DesignPoint application has been discontinued.
        /// This property is ignored.
        /// </summary>
        [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
        public bool WebConfig;
        /// <summary>
        /// Defaults to red in the constructor.
        /// </summary>
        public Color HotColor;
        /// <summary>
        /// A byte, so it runs from 0 to 255. The constructor sets 255, the top of the range.
        /// </summary>
        public byte NotHotOpacity;
        /// <summary>
        /// Defaults to DoubleLinearGradient, with LightBlue as the outer colour and White as the
        /// inner colour.
        /// </summary>
        public WindowFillOptions WindowFillOption;
        public Color WindowFillOuterColor;
        public Color WindowFillInnerColor;
        /// <summary>
        /// Defaults to true in the constructor.
        /// </summary>
        public bool WindowFillWithHotColor;
        /// <summary>
        /// The constructor sets this to 1.1.
        /// </summary>
        public float CameraZMultiplier { get; set; }
        /// <summary>
        /// Defaults to White. Setting the same colour keeps the default look.
        /// </summary>
        public Color LineColorInsteadOfWhite;
        public Color BackgroundColor;
        /// <summary>
        /// Starts as false. The constructor never assigns ImageCache, so it stays null until a
        /// caller sets it.
        /// </summary>
        public bool CacheIntermediateImages;
        public IFenmeroDataCache ImageCache;
        
        /// <summary>
        /// DateTime.MinValue is the starting value, so code that checks this field can tell when it
        /// was never set.
        /// </summary>
        public DateTime ReferenceTime;

        /// <summary>
        /// Internal and never set here, so it is null until code in this assembly assigns it.
        /// </summary>
        internal Direct3DUtilitiesCache Direct3DCache { get; set; }

        /// <summary>
        /// Square-canvas overload. The same TCH value is passed as both the height and the width,
        /// so a TCH of 600 gives a 600 by 600 canvas.
        /// </summary>
        public RenderParams(float PPUM, float MPS, float MPT, int TCH, PointF OriginPT, 
            bool BlackOnWhite, bool WireOnly, bool UseSmoothing):
            this(PPUM, MPS, MPT, TCH, TCH, OriginPT,
            BlackOnWhite, WireOnly, UseSmoothing)
        {
        }

        /// <summary>
        /// Only the arguments are copied into fields. Everything assigned after UseSmoothing is a
        /// fixed default that callers change afterwards.
        /// </summary>
        public RenderParams(float PPUM, float MPS, float MPT, int TCH, int TCW, PointF OriginPT,
            bool BlackOnWhite, bool WireOnly, bool UseSmoothing)
        {
            this.PixelsPerUnitOfMeasurment = PPUM;
            this.MarginPixelsSide = MPS;
            this.MarginPixelsTop = MPT;
            this.TotalCanvasHeight = TCH;
            this.TotalCanvasWidth = TCW;
            this.Origin = OriginPT;
            this.BlackOnWhite = BlackOnWhite;
            this.WireOnly = WireOnly;
            this.UseSmoothing = UseSmoothing;
            this.HotColor = Color.Red;
            this.NotHotOpacity = 255;
            this.WindowFillOption = WindowFillOptions.DoubleLinearGradient;
            this.WindowFillOuterColor = Color.LightBlue;
            this.WindowFillInnerColor = Color.White;
            this.BackgroundColor = Color.Black;
            this.WindowFillWithHotColor = true;
            this.LineColorInsteadOfWhite = Color.White;
            this.CacheIntermediateImages = false;
            this.ReferenceTime = DateTime.MinValue;
            this.CameraZMultiplier = 1.1f;
        }
    }
}
