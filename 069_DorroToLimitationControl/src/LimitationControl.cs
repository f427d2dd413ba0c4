/*
 * Defines one limitation entry's geometry, the warning kinds and layout constants, and a typed
 * list of entries for the container. Each LimitationControl holds a start point and a width. From
 * these, Initialize computes its height and its outer, icon, warning and message rectangles, then
 * builds one outline path from them. The height depends on whether the warning kind shows an icon
 * and, if it does, on the measured text. ScrollLimitationControl moves an entry and repeats that
 * layout with a reset path, and Contains doubles as hit test and highlight setter.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using WeltaRia;
using Point = System.Drawing.Point;
using System.Drawing.Printing;
using System.Drawing.Imaging;

namespace DorroTo.LimitationControl
{
    /// <summary>
    /// Receives the LimitationControl as an object; callers cast it back.
    /// </summary>
    public delegate void LimitationEventHandler(object activeLimitationControl);

    /// <summary>
    /// Only None makes an entry show no icon or warning column; the other four each map to an image
    /// in the container.
    /// </summary>
    public enum WarningType
    {
        SoftWarning,
        HardWarning,
        None,
        UnitIsComplete,
        MullAssessment
    }

    public abstract class MyConstants
    {
        public const int FONT_SIZE = 9;
        public const string FONT_FAMILY = "Microsoft Sans Serif";
        /// <summary>
        /// Pixel margin used for the first entry's position and for the horizontal inset applied on
        /// each layout.
        /// </summary>
        public const int OFFSET = 3;
        public const int WARNING_WIDTH = 18;
        public const int IMAGE_WIDTH = 18;
        public const int IMAGE_HEIGHT = 18;
        /// <summary>
        /// Fixed height, in 96-DPI pixels, of entries without an icon.
        /// </summary>
        public const int MAX_MESSAGE_HEIGHT = 15;
    }

    public partial class LimitationControl
    {
        private Point m_ptEndLocation;
        private Point m_ptStartLocation;
        private int m_nWidth;
        private int m_nHeight;
        private int m_nMessageWidth;
        private bool m_bActivated;
        private WarningType m_eWarning;
        private WeltaRia.Limitations m_oLimitation;
        private bool m_bUsingUxConfigurator;

        #region Properties

        /// <summary>
        /// Accumulates figures on every Initialize, so re-layout must Reset it first, as
        /// ScrollLimitationControl does.
        /// </summary>
        public GraphicsPath AllGraphics
        {
            get; private set;
        }

        public Rectangle RC_Image
        {
            get; private set;
        }

        public Rectangle RC_Warning
        {
            get; private set;
        }

        public Rectangle RC_Message
        {
            get; private set;
        }

        /// <summary>
        /// Whole entry area; the only rectangle used for click hit testing.
        /// </summary>
        private Rectangle RC_Limitation
        {
            get; set;
        }

        public Point EndLocation
        {
            get
            {
                return this.m_ptEndLocation;
            }
            set
            {
                this.m_ptEndLocation = value;
            }
        }

        public Limitations LimitationObject
        {
            get
            {
                return this.m_oLimitation;
            }
        }

		public string MessageText
		{
			get; private set;
		}

        public bool Activated
        {
            get
            {
                return this.m_bActivated;
            }
            set
            {
                this.m_bActivated = value;
            }
        }

        public WarningType Warning
        {
            get
            {
                return this.m_eWarning;
            }
        }

        #endregion Properties

        public LimitationControl(Limitations oLimitation, Point startLocation, bool usingUxConfigurator)
        {
            this.m_bActivated = false;
            this.m_oLimitation = oLimitation;
            this.m_ptStartLocation = startLocation;
            this.m_bUsingUxConfigurator = usingUxConfigurator;

            this.AllGraphics = new GraphicsPath();
        }

        public void Initialize(int width, Graphics Graphics)
        {
            this.m_nWidth = width;
            // Runs ahead of the layout steps, which read the warning type and message text.
            this.FillData();
            this.InitializeRectangles(Graphics);
            this.AddOutlineRectangles();
            // End Y is start plus computed height; the container chains entries through this
            // value.
            this.m_ptEndLocation.Y = this.m_ptStartLocation.Y + this.m_nHeight;
        }

        public void ScrollLimitationControl(Point ptStart, int width, Graphics Graphics)
        {
            // X is inset by OFFSET from the given point, while Y is taken as-is.
            this.m_ptStartLocation.X = ptStart.X + MyConstants.OFFSET;
            this.m_ptStartLocation.Y = ptStart.Y;
            this.m_ptEndLocation = this.m_ptStartLocation;
            this.m_nWidth = width;
            // Without this reset, the following Initialize would add a second set of outline
            // figures on top of the old ones.
            this.AllGraphics.Reset();
            this.Initialize(this.m_nWidth, Graphics);
        }

        public bool Contains(Point click)
        {
            // Sets Activated as a side effect, so a miss also clears the highlight.
            this.m_bActivated = this.RC_Limitation.Contains(click);

            return this.m_bActivated;
        }

        public static bool DisplayLimitationIcon(WarningType WarningType)
        {
            return WarningType == DorroTo.LimitationControl.WarningType.HardWarning ||
                    WarningType == DorroTo.LimitationControl.WarningType.SoftWarning ||
                    WarningType == DorroTo.LimitationControl.WarningType.UnitIsComplete ||
                    WarningType == DorroTo.LimitationControl.WarningType.MullAssessment;
        }

        private void InitializeRectangles(Graphics Graphics)
        {
            if (LimitationControl.DisplayLimitationIcon(m_eWarning))
            {
                this.CalculateMessageSize(Graphics);

                this.RC_Limitation = new Rectangle(m_ptStartLocation, new Size(this.m_nWidth, this.m_nHeight));
                // The column width scales with DpiX: 18 at 96 DPI, and 18*120/96 = 22.5 at 120
                // DPI, which Convert.ToInt32 rounds to even, giving 22.
                this.RC_Warning = new Rectangle(m_ptStartLocation, new Size(Convert.ToInt32(MyConstants.WARNING_WIDTH * Graphics.DpiX / 96), this.m_nHeight));
                this.RC_Image = new Rectangle(m_ptStartLocation, new Size(Convert.ToInt32(MyConstants.IMAGE_WIDTH * Graphics.DpiX / 96), Convert.ToInt32(MyConstants.IMAGE_HEIGHT * Graphics.DpiX / 96)));

                this.m_nMessageWidth = m_nWidth - Convert.ToInt32(MyConstants.WARNING_WIDTH * Graphics.DpiX / 96);
                // The message starts right after the warning column and fills the remaining width,
                // so the two share the full entry height.
                this.RC_Message = new Rectangle(m_ptStartLocation.X + Convert.ToInt32(MyConstants.WARNING_WIDTH * Graphics.DpiX / 96), m_ptStartLocation.Y, this.m_nMessageWidth, this.m_nHeight);
            }
            else
            {
                // Without an icon the entry keeps a fixed height of 15 pixels at 96 DPI, whatever the
                // text length.
                this.m_nHeight = Convert.ToInt32(MyConstants.MAX_MESSAGE_HEIGHT * Graphics.DpiX / 96);

                this.RC_Limitation = new Rectangle(m_ptStartLocation, new Size(this.m_nWidth, this.m_nHeight));
                this.RC_Message = new Rectangle(m_ptStartLocation, new Size(this.m_nWidth, this.m_nHeight));
            }
        }

        private void CalculateMessageSize(Graphics Graphics)
        {
            if (!string.IsNullOrEmpty(this.MessageText))
            {
                StringFormat format = new StringFormat();
                format.Alignment = StringAlignment.Near;
                format.LineAlignment = StringAlignment.Near;

                // The wrap width subtracts the DPI-scaled WARNING_WIDTH, as the message rectangle
                // does.
                SizeF contentSize = Graphics.MeasureString(this.MessageText, new Font(MyConstants.FONT_FAMILY, MyConstants.FONT_SIZE, FontStyle.Regular), this.m_nWidth - Convert.ToInt32(MyConstants.WARNING_WIDTH * Graphics.DpiX / 96), format);

                // The height is the larger of the rounded-up text height and the scaled icon
                // width. Example at 96 DPI: measured 31.2 gives 32, while measured 14 gives 18.
                if (contentSize.Height > Convert.ToInt32(MyConstants.WARNING_WIDTH * Graphics.DpiX / 96))
                {
                    this.m_nHeight = (int)Math.Ceiling(contentSize.Height);
                }
                else
                {
                    this.m_nHeight = Convert.ToInt32(MyConstants.WARNING_WIDTH * Graphics.DpiX / 96);
                }
            }
            else
            {
                // An empty or null message still reserves one icon's height.
                this.m_nHeight = Convert.ToInt32(MyConstants.WARNING_WIDTH * Graphics.DpiX / 96);
            }
        }

        private void AddOutlineRectangles()
        {
            this.AllGraphics.StartFigure();

            Rectangle[] rectangles;

            if (LimitationControl.DisplayLimitationIcon(m_eWarning))
            {
                // With an icon, the outline includes the warning column's edge; without one, the
                // outer and message rectangles coincide.
                rectangles = new Rectangle[] { this.RC_Limitation, this.RC_Warning, this.RC_Message };
            }
            else
            {
                rectangles = new Rectangle[] { this.RC_Limitation, this.RC_Message };
            }

            this.AllGraphics.AddRectangles(rectangles);
            this.AllGraphics.CloseFigure();
        }
    }

    /// <summary>
    /// Only the indexer is typed; Add still accepts any object, and reading a non-LimitationControl
    /// through the indexer throws InvalidCastException.
    /// </summary>
    public class LimitationControlList : ArrayList
    {

        public LimitationControl this[int indexin]
        {
            get
            {
                return (LimitationControl)base[indexin];
            }
            set
            {
                base[indexin] = value;
            }
        }
    }
}
